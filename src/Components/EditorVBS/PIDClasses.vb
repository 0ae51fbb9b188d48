' Plain property-bag classes that carry type information and lookup results between other parts of
' the editor code. A cRequestInfo describes what to look up, a cXMLInfo or cReturnTypelib carries
' a DataSet back together with an error code, and cPID, cItemInfo, cTypeLibInfo and
' cTypeLibArgInfo describe an identifier, a member and its arguments. Apart from the cRequestInfo
' constructor and the text-to-integer round trip in cPID.ErrorCode, each property only reads or
' writes one private field, so any checking or conversion happens in the code that fills these
' objects. String fields in cXMLInfo, cItemInfo and cRequestInfo start as "", while those in cPID,
' cTypeLibInfo and cTypeLibArgInfo start as Nothing, so readers of the latter must allow for
' Nothing.
Namespace Components.EditorVBS
<DoNotObfuscate()> _
Class cXMLInfo
    <DoNotObfuscate()> _
    Enum ErrorKind
        ''' <summary>
        ''' errorNoError is 0, the default of any ErrorKind value, so comparing ErrorNumber with
        ''' errorNoError is the success test; the other codes run 1 to 12 without gaps.
        ''' </summary>
        errorNoError = 0
        errorNoObject = 1
        errorNoEnumerator = 2
        errorNoPID = 3
        errorInvalidPID = 4
        errorNoMoniker = 5
        errorInvalidMoniker = 6
        errorNoMember = 7
        errorUnknownObject = 8
        errorUnknownWMIClass = 9
        errorUnknownADSIClass = 10
        errorEnum = 11
        errorDeclare = 12
    End Enum

    <DoNotObfuscate()> _
    Enum TypeKind
        ''' <summary>
        ''' TypeKind has no member for 0; p_Kind is initialised to typeCOM so a new instance never
        ''' starts on that unnamed value.
        ''' </summary>
        typeCOM = 1
        typeWMI = 2
        typeWINNT = 3
        typeLDAP = 4
    End Enum

    ''' <summary>
    ''' Kind defaults to typeCOM, so code that fills a WMI, WINNT or LDAP result has to set Kind
    ''' explicitly or it will be read as COM.
    ''' </summary>
    Private p_Kind As cXMLInfo.TypeKind = cXMLInfo.TypeKind.typeCOM

    ''' <summary>
    ''' p_dataset, p_errortoken and p_row have no initialiser and stay Nothing until assigned, so
    ''' callers must check them before use.
    ''' </summary>
    Private p_dataset As DataSet
    Private p_class As String = ""
    Private p_errornumber As ErrorKind = ErrorKind.errorNoError
    Private p_errordesc As String = ""
    Private p_iface As String = ""
    Private p_typelib As String = ""
    Private p_errordata As String = ""
    Private p_errortoken As ActiproSoftware.SyntaxEditor.TokenBase
    Private p_namespace As String = ""
    Private p_row As System.Data.DataRow
    ''' <summary>
    ''' Hands out the stored DataRow reference itself, so edits made through it change the row in
    ''' its owning table.
    ''' </summary>
    Public Property ErrorObjectInfo() As System.Data.DataRow
        Get
            Return p_row
        End Get
        Set(ByVal value As System.Data.DataRow)
            p_row = value
        End Set
    End Property
    Public Property WMINameSpace() As String
        Get
            Return p_namespace
        End Get
        Set(ByVal value As String)
            p_namespace = value
        End Set
    End Property
    Public Property ErrorData() As String
        Get
            Return p_errordata
        End Get
        Set(ByVal value As String)
            p_errordata = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the token reference exactly as given, with no copy made here.
    ''' </summary>
    Public Property ErrorToken() As ActiproSoftware.SyntaxEditor.TokenBase
        Get
            Return p_errortoken
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.TokenBase)
            p_errortoken = value
        End Set
    End Property
    Public Property TypeLib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
    Public Property UsedInterface() As String
        Get
            Return p_iface
        End Get
        Set(ByVal value As String)
            p_iface = value
        End Set
    End Property
    Public Property Kind() As cXMLInfo.TypeKind
        Get
            Return p_Kind
        End Get
        Set(ByVal value As cXMLInfo.TypeKind)
            p_Kind = value
        End Set
    End Property
    Public Property Data() As DataSet
        Get
            Return p_dataset
        End Get
        Set(ByVal value As DataSet)
            p_dataset = value
        End Set
    End Property
    Public Property ClassName() As String
        Get
            Return p_class
        End Get
        Set(ByVal value As String)
            p_class = value
        End Set
    End Property
    Public Property ErrorNumber() As cXMLInfo.ErrorKind
        Get
            Return p_errornumber
        End Get
        Set(ByVal value As cXMLInfo.ErrorKind)
            p_errornumber = value
        End Set
    End Property
    Public Property ErrorDescription() As String
        Get
            Return p_errordesc
        End Get
        Set(ByVal value As String)
            p_errordesc = value
        End Set
    End Property
End Class
<DoNotObfuscate()> _
Class cReturnTypelib
    <DoNotObfuscate()> _
    Enum Errorcode As Integer
        ''' <summary>
        ''' These numbers do not match cXMLInfo.ErrorKind (err_Unknown_ADSIClass is 4 here,
        ''' errorUnknownADSIClass is 10), so codes cannot be moved between the two enums by value.
        ''' </summary>
        err_no_error = 0
        err_loaded_from_file = 1
        err_typelib_not_found = 2
        err_locked = 3
        err_Unknown_ADSIClass = 4
    End Enum
    Private p_dataset As DataSet
    Private p_errcode As Errorcode

    Public Property DataSet() As DataSet
        Get
            Return p_dataset
        End Get
        Set(ByVal value As DataSet)
            p_dataset = value
        End Set
    End Property
    Public Property Err() As Errorcode
        Get
            Return p_errcode
        End Get
        Set(ByVal value As Errorcode)
            p_errcode = value
        End Set
    End Property
End Class
<DoNotObfuscate()> _
Class cItemInfo
    ''' <summary>
    ''' Created up front so Arguments is never Nothing unless a caller assigns Nothing; it is a
    ''' one-based Visual Basic Collection, so the first argument is at index 1.
    ''' </summary>
    Private p_args As New Collection
    Private p_typelib As String = ""
    Private p_isEnumerator As Boolean = False
    Private p_return As String = ""
    ''' <summary>
    ''' ReturnType is a 64-bit Long starting at 0.
    ''' </summary>
    Private p_returntype As Long = 0
    Private p_isEnum As Boolean = False


    Public Property isEnum() As Boolean
        Get
            Return p_isEnum
        End Get
        Set(ByVal value As Boolean)
            p_isEnum = value
        End Set
    End Property
    Public Property ReturnType() As Long
        Get
            Return p_returntype
        End Get
        Set(ByVal value As Long)
            p_returntype = value
        End Set
    End Property
    Public Property ReturnValue() As String
        Get
            Return p_return
        End Get
        Set(ByVal value As String)
            p_return = value
        End Set
    End Property
    Public Property isEnumerator() As Boolean
        Get
            Return p_isEnumerator
        End Get
        Set(ByVal value As Boolean)
            p_isEnumerator = value
        End Set
    End Property
    Public Property Arguments() As Collection
        Get
            Return p_args
        End Get
        Set(ByVal value As Collection)
            p_args = value
        End Set
    End Property
    Public Property Typelib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
End Class
<DoNotObfuscate()> _
Class cRequestInfo

    <DoNotObfuscate()> _
    Enum specialKind
        NONE = 0
        WMI = 1
        WINNT = 2
        LDAP = 3
        CUSTOM = 4
    End Enum

    Private p_name As String = ""
    Private p_pid As String = ""
    Private p_typelib As String = ""
    ''' <summary>
    ''' NONE (0) is the default, so a request whose Kind is never set is not treated as any of the
    ''' special kinds.
    ''' </summary>
    Private p_kind As specialKind = specialKind.NONE
    Private p_data1 As String = ""
    Private p_wminamespace As String = ""
    Private p_wmiclass As String = ""
    Private p_filename As String = ""
    ''' <summary>
    ''' Every string field starts as "", so comparisons against "" work without a separate Nothing
    ''' check.
    ''' </summary>
    Private p_preset As String = ""
    Private p_isBasic As Boolean = False
    Public Property isBasic() As Boolean
        Get
            Return p_isBasic
        End Get
        Set(ByVal value As Boolean)
            p_isBasic = value
        End Set
    End Property
    Public Property preSet() As String
        Get
            Return p_preset
        End Get
        Set(ByVal value As String)
            p_preset = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return p_filename
        End Get
        Set(ByVal value As String)
            p_filename = value
        End Set
    End Property
    ''' <summary>
    ''' The only constructor, so every request is created with a PID; iface goes into Name and tlib
    ''' into Typelib, e.g. New cRequestInfo("x") leaves Name and Typelib as "".
    ''' </summary>
    Sub New(ByVal pid As String, Optional ByVal iface As String = "", Optional ByVal tlib As String = "")
        p_pid = pid
        p_name = iface
        p_typelib = tlib
    End Sub
    Public Property WMINamespace() As String
        Get
            Return p_wminamespace
        End Get
        Set(ByVal value As String)
            p_wminamespace = value
        End Set
    End Property
    Public Property WMIClass() As String
        Get
            Return p_wmiclass
        End Get
        Set(ByVal value As String)
            p_wmiclass = value
        End Set
    End Property
    Public Property Data1() As String
        Get
            Return p_data1
        End Get
        Set(ByVal value As String)
            p_data1 = value
        End Set
    End Property

    Public Property Kind() As specialKind
        Get
            Return p_kind
        End Get
        Set(ByVal value As specialKind)
            p_kind = value
        End Set
    End Property
    Public Property Typelib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return p_name
        End Get
        Set(ByVal value As String)
            p_name = value
        End Set
    End Property
    Public Property PID() As String
        Get
            Return p_pid
        End Get
        Set(ByVal value As String)
            p_pid = value
        End Set
    End Property
End Class
<DoNotObfuscate()> _
Class cPID
    Private p_pid As String
    Private p_typelib As String
    Private p_exec As String
    Private p_err As String
    Private p_company As String
    Private p_product As String

    <DoNotObfuscate()> _
    Public Property Company() As String
        Get
            Return p_company
        End Get
        Set(ByVal value As String)
            p_company = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Product() As String
        Get
            Return p_product
        End Get
        Set(ByVal value As String)
            p_product = value
        End Set
    End Property
    ''' <summary>
    ''' The code is kept as text in the String field p_err and turned back into an integer with CInt
    ''' on read, so the round trip depends on p_err holding the numeric text the setter wrote.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Property ErrorCode() As errCodes
        Get
            Return CInt(p_err)
        End Get
        Set(ByVal value As errCodes)
            p_err = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property PID() As String
        Get
            Return p_pid
        End Get
        Set(ByVal value As String)
            p_pid = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Typelib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Exec() As String
        Get
            Return p_exec
        End Get
        Set(ByVal value As String)
            p_exec = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Enum errCodes
        err_no_error = 0
        err_no_clsid = 1
        err_no_exec = 2
        err_exec_does_not_exist = 3
    End Enum
End Class
<DoNotObfuscate()> _
Class cTypeLibInfo
    Private p_name As String
    Private p_event As String
    Private p_enumerator As String
    Private p_argcount As String
    Private p_functype As String
    ''' <summary>
    ''' Created up front and one-based, like cItemInfo's argument collection, so Arguments is usable
    ''' without first assigning a Collection.
    ''' </summary>
    Private p_Args As New Collection()
    Private p_const As String
    Private p_returnGUID As String
    Private p_returnGUIDName As String
    Private p_returnVarType As String
    Private p_returnDefaultValue As String
    Private p_help As String
    Private p_helpfile As String
    ''' <summary>
    ''' HelpIndex is the only numeric field and starts at 0; every other field is a String that
    ''' starts as Nothing.
    ''' </summary>
    Private p_helpindex As Long
    Private p_typelib As String
    Private p_typelib2 As String
    Private p_returnGUIDName2 As String
    Private p_returnvartype2 As String
    Private p_isKey As String
    Private p_WMIPrivileges As String

    <DoNotObfuscate()> _
    Public Property WMIPrivileges() As String
        Get
            Return p_WMIPrivileges
        End Get
        Set(ByVal value As String)
            p_WMIPrivileges = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property isKey() As String
        Get
            Return p_isKey
        End Get
        Set(ByVal value As String)
            p_isKey = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property AlternateReturnVarType() As String
        Get
            Return p_returnvartype2
        End Get
        Set(ByVal value As String)
            p_returnvartype2 = value
        End Set
    End Property
    ''' <summary>
    ''' AlternateTypelib, AlternateGUIDName and AlternateReturnVarType keep a second typelib, GUID
    ''' name and return var type next to the primary Typelib, GUIDName and ReturnVarType.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Property AlternateTypelib() As String
        Get
            Return p_typelib2
        End Get
        Set(ByVal value As String)
            p_typelib2 = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property AlternateGUIDName() As String
        Get
            Return p_returnGUIDName2
        End Get
        Set(ByVal value As String)
            p_returnGUIDName2 = value
        End Set
    End Property
    ''' <summary>
    ''' Entry is the member's name held in p_name; assigning to the property name in the getter
    ''' returns that value just as Return would.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Property Entry() As String
        Get
            Entry = p_name
        End Get
        Set(ByVal value As String)
            p_name = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Arguments() As Collection
        Get
            Return p_Args
        End Get
        Set(ByVal value As Collection)
            p_Args = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property isEvent() As String
        Get
            Return p_event
        End Get
        Set(ByVal value As String)
            p_event = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text, like isEvent, isConst and isKey, so what counts as true is decided by the
    ''' code that fills and reads it.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Property isEnumerator() As String
        Get
            isEnumerator = p_enumerator
        End Get
        Set(ByVal value As String)
            p_enumerator = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Typelib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property isConst() As String
        Get
            Return p_const
        End Get
        Set(ByVal value As String)
            p_const = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property FuncType() As String
        Get
            Return p_functype
        End Get
        Set(ByVal value As String)
            p_functype = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property ReturnVarType() As String
        Get
            Return p_returnVarType
        End Get
        Set(ByVal value As String)
            p_returnVarType = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property ArgCount() As String
        Get
            Return p_argcount
        End Get
        Set(ByVal value As String)
            p_argcount = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property GUID() As String
        Get
            Return p_returnGUID
        End Get
        Set(ByVal value As String)
            p_returnGUID = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property GUIDName() As String
        Get
            Return p_returnGUIDName
        End Get
        Set(ByVal value As String)
            p_returnGUIDName = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property ReturnDefaultValue() As String
        Get
            Return p_returnDefaultValue
        End Get
        Set(ByVal value As String)
            p_returnDefaultValue = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Help() As String
        Get
            Return p_help
        End Get
        Set(ByVal value As String)
            p_help = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property HelpFile() As String
        Get
            Return p_helpfile
        End Get
        Set(ByVal value As String)
            p_helpfile = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property HelpIndex() As Long
        Get
            Return p_helpindex
        End Get
        Set(ByVal value As Long)
            p_helpindex = value
        End Set
    End Property
End Class
<DoNotObfuscate()> _
Class cTypeLibArgInfo
    Private tag As String
    Private p_tokentext As String
    ''' <summary>
    ''' Numeric fields default to 0 and Boolean fields to False, while string fields start as
    ''' Nothing because none of them has an initialiser.
    ''' </summary>
    Private p_line As Long
    Private p_scope As Long
    Private p_scopename As String
    Private p_paramArray As Boolean
    Private p_argcount As Long
    Private p_functype As Long
    Private p_isOptional As Boolean
    Private p_isByVal As Boolean
    Private p_name As String
    Private p_vartype As Long
    Private p_guid As String
    Private p_guidname As String
    Private p_default As String

    <DoNotObfuscate()> _
    Public Property isByVal() As Boolean
        Get
            Return p_isByVal
        End Get
        Set(ByVal value As Boolean)
            p_isByVal = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property isParamArray() As Boolean
        Get
            Return p_paramArray
        End Get
        Set(ByVal value As Boolean)
            p_paramArray = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property isOptional() As Boolean
        Get
            Return p_isOptional
        End Get
        Set(ByVal value As Boolean)
            p_isOptional = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property FuncType() As Long
        Get
            Return p_functype
        End Get
        Set(ByVal value As Long)
            p_functype = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property ArgCount() As Long
        Get
            Return p_argcount
        End Get
        Set(ByVal value As Long)
            p_argcount = value
        End Set
    End Property
    ''' <summary>
    ''' VarType is a Long here, while cTypeLibInfo keeps its return var types as strings, so moving
    ''' a value between the two needs a conversion.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Property VarType() As Long
        Get
            Return p_vartype
        End Get
        Set(ByVal value As Long)
            p_vartype = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Name() As String
        Get
            Name = p_name
        End Get
        Set(ByVal value As String)
            p_name = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property DefaultValue() As String
        Get
            DefaultValue = p_default
        End Get
        Set(ByVal value As String)
            p_default = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property GUID() As String
        Get
            GUID = p_guid
        End Get
        Set(ByVal value As String)
            p_guid = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property GUIDName() As String
        Get
            GUIDName = p_guidname
        End Get
        Set(ByVal value As String)
            p_guidname = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Line() As Long
        Get
            Return p_line
        End Get
        Set(ByVal value As Long)
            p_line = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Scope() As Long
        Get
            Return p_scope
        End Get
        Set(ByVal value As Long)
            p_scope = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property ScopeName() As String
        Get
            Return p_scopename
        End Get
        Set(ByVal value As String)
            p_scopename = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property TokenText() As String
        Get
            Return p_tokentext
        End Get
        Set(ByVal value As String)
            p_tokentext = value
        End Set
    End Property
End Class


End Namespace
