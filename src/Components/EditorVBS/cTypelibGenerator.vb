' Turns COM type libraries, live WMI classes and directory schema classes into DataSets of string
' columns, saved as XML files under DIR_XML, that describe members, arguments and return types; it
' also builds the same table shape from a script class in an editor document. GetObjectXML
' normalizes a request, picks the file path and either loads the saved file or calls
' GenerateXMLTypelib, which finds the library through the registry and exports it via ExportToXML.
' ExportToXML merges interfaces through AddCommonTypelib, PrototypeMember, GetArgs and PackXML,
' deduplicating names in doublechecker, while AddToDo queues referenced types in collToDo for
' later export.
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports TLI

Namespace Components.EditorVBS
    ''' <summary>
    ''' Holds per-instance state that links calls together: the default interface, event interface
    ''' and typelib GUID found by the last GetTypelib, ExamineTLib or FindTypelib, the queue of
    ''' referenced types, and the name set that each export resets. Calls are therefore not
    ''' independent: GenerateXMLTypelib relies on p_defaultinterface left by GetTypelib, and
    ''' GetObjectXML refuses to run while another call of it is still in progress.
    ''' </summary>
    <DoNotObfuscate>
    Friend Class cTypelibGenerator

        ''' <summary>
        ''' Raised by GenerateXMLTypelib once the library has loaded; onGenerateEnd follows after
        ''' the single export in non-persist mode, but before the export loop in persist mode.
        ''' Neither is raised when the library cannot be found or loaded.
        ''' </summary>
        Public Event onGenerateBegin()
        Public Event onGenerateEnd()
        ''' <summary>
        ''' Set by FindTypelib to the GUID it was given whenever that GUID resolves to a file;
        ''' because GetRegisteredTypelibs runs FindTypelib for every registered library, it holds
        ''' the last GUID that resolved after that call.
        ''' </summary>
        Public TypelibCLSID As String = ""
        Private tlibs As New Collection
        ''' <summary>
        ''' Cleared at the start of each GetTypelib; holds the CLSID string after the ProgID lookup
        ''' and is replaced by an interface name when ExamineTLib finds a match. GenerateXMLTypelib
        ''' uses it as the interface to export when the request has no name, and writes it into
        ''' info.ini.
        ''' </summary>
        Private p_defaultinterface As String = ""
        ''' <summary>
        ''' Default event interface of the matched coclass, set only by ExamineTLib and written to
        ''' info.ini as the Event entry.
        ''' </summary>
        Private p_eventinterface As String = ""
        ''' <summary>
        ''' Typelib GUID read from the CLSID's TypeLib key or from a successful FindTypelib; exposed
        ''' through TypeLibGUID.
        ''' </summary>
        Private p_tlibguid As String = ""

        ''' <summary>
        ''' Codes stored in the FuncType column: PrototypeMember maps function and property
        ''' invoke-kind combinations to 0 through 7, value entries use 10 and script variables 11,
        ''' and GetClassPrototype merges a read-only and a write-only property of the same name into
        ''' 2.
        ''' </summary>
        <DoNotObfuscate>
        Enum InvokeKindEnum
            type_sub = 0
            type_function = 1
            ''' <summary>
            ''' Values 2 to 7 follow PrototypeMember's property cases: get+put is 2, get+put+putref
            ''' 3, get+putref 4, get alone 5, put alone 6, put+putref 7. WMI properties use 2, 5 and
            ''' 6 according to their read and write qualifiers.
            ''' </summary>
            type_prop_rw = 2
            type_prop_rwo = 3
            type_prop_ro = 4
            type_prop_r = 5
            type_prop_w = 6
            type_prop_wo = 7
            ''' <summary>
            ''' CreateWMIEnum and the value branch of PrototypeMember set FuncType 10 directly as a
            ''' number rather than through this name.
            ''' </summary>
            type_const = 10
            type_variable = 11
        End Enum

        ''' <summary>
        ''' Selects which directory schema AddSchemaProps opens: WINNT binds to the local WinNT
        ''' schema, LDAP to the schema of the domain.
        ''' </summary>
        <DoNotObfuscate>
        Enum EnumProvider
            WINNT = 1
            LDAP = 2
        End Enum

        ''' <summary>
        ''' Script-facing names for a subset of TliVarType values, used as the return type of
        ''' manually added rows in AddManual; vtDataAccess reuses VT_UNKNOWN.
        ''' </summary>
        <DoNotObfuscate>
        Enum VarTypes
            vtEmpty = TliVarType.VT_EMPTY
            vtNull = TliVarType.VT_NULL
            vtInteger = TliVarType.VT_I2
            vtLong = TliVarType.VT_I4
            vtSingle = TliVarType.VT_R4
            vtDouble = TliVarType.VT_R8
            vtCurrency = TliVarType.VT_CY
            vtDate = TliVarType.VT_DATE
            vtString = TliVarType.VT_BSTR
            vtObject = TliVarType.VT_DISPATCH
            vtError = TliVarType.VT_ERROR
            vtBoolean = TliVarType.VT_BOOL
            vtVariant = TliVarType.VT_VARIANT
            vtDataAccess = TliVarType.VT_UNKNOWN
            vtDecimal = TliVarType.VT_DECIMAL
            vtByte = TliVarType.VT_UI1
            ''' <summary>
            ''' 999 in decimal, the same placeholder the WMI property export keeps in proptype when
            ''' a property's cimtype cannot be read.
            ''' </summary>
            vtUnknown = &H3E7
        End Enum

        ''' <summary>
        ''' Only the first member is numbered, so the values run 0, 1, 2 in declaration order.
        ''' </summary>
        <DoNotObfuscate>
        Enum Typelib_Error
            err_no_error = 0
            err_typelib_not_found
            err_locked
        End Enum

        ''' <summary>
        ''' NONE is 0 and the rest follow as 1, 2, 3; the request objects themselves carry
        ''' cRequestInfo.specialKind, which GetObjectXML and ExportToXML branch on.
        ''' </summary>
        <DoNotObfuscate>
        Enum SpecialKind
            NONE = 0
            WMI
            WINNT
            LDAP
        End Enum

        ''' <summary>
        ''' Uppercases the first character of the text and the first character after every dot, and
        ''' lowercases everything else, one character at a time; e.g. "scripting.FILESYSTEMOBJECT"
        ''' becomes "Scripting.Filesystemobject". An empty string returns empty.
        ''' </summary>
        Public Function ConvertCase(ByVal text As String) As String
            Dim ret As String = ""
            Dim oneletter As String
            Dim firstletter As Boolean = True
            For poi As Integer = 0 To text.Length - 1
                oneletter = text.Substring(poi, 1)
                If firstletter Then
                    ret += oneletter.ToUpper
                    firstletter = False
                Else
                    ret += oneletter.ToLower
                End If
                ' Checked after the character has been appended, so the dot itself is kept as is
                ' and only the character following it is uppercased.
                If oneletter = "." Then
                    firstletter = True
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Re-entry guard for GetObjectXML: set for the whole call and cleared in its Finally
        ''' block, so a nested call, for instance from events pumped by the Application.DoEvents
        ''' calls during generation, gets err_locked instead of running against the shared to-do
        ''' queue, schema stream and directory state.
        ''' </summary>
        Private locked As Boolean = False

        ''' <summary>
        ''' Returns the member table for one request. The request is normalized in place (ByRef),
        ''' its XML path is chosen and stored in RequestInfo.FileName, xmlfilepathname and xmlfile,
        ''' and the file is then loaded or generated. useSameDir reuses the folder chosen by the
        ''' previous call, so it needs an earlier call that picked a path. Result codes: err_locked
        ''' on re-entry, err_loaded_from_file for a saved file, err_typelib_not_found or
        ''' err_Unknown_ADSIClass when generation yields no table.
        ''' </summary>
        Public Function GetObjectXML(ByRef RequestInfo As cRequestInfo, Optional ByVal useSameDir As Boolean = False, Optional ByRef xmlfile As String = "") As cReturnTypelib


            If locked Then
                Dim retvalue As New cReturnTypelib
                retvalue.Err = cReturnTypelib.Errorcode.err_locked
                Return retvalue
            End If

            locked = True
            Try

            'SECRET: You can define interface for PIDs 
            'Example: dim fs: set fs=createobject("scripting.filesystemobject:filesystem")
            Dim indx
            ' Normalizes the requested name: the "Enum_" prefix that PrototypeMember and GetArgs
            ' put on enum type names is removed, and a "name:preset" form is split so that
            ' AddCommonTypelib can filter the interface's members by that preset.
            If RequestInfo.Name <> "" Then
                If RequestInfo.Name.StartsWith("Enum_") Then
                    RequestInfo.Name = RequestInfo.Name.Substring(5)
                End If
                ' InStr is 1-based: for "GlobalObj:Buttons" it returns 10, so preSet becomes
                ' Substring(10) = "Buttons" and Name becomes Substring(0, 9) = "GlobalObj"; Kind
                ' switches to CUSTOM so the file is named after the preset.
                If InStr(RequestInfo.Name, ":") > 0 Then
                    indx = InStr(RequestInfo.Name, ":")
                    RequestInfo.preSet = RequestInfo.Name.Substring(indx)
                    RequestInfo.Name = RequestInfo.Name.Substring(0, indx - 1)
                    RequestInfo.Kind = cRequestInfo.specialKind.CUSTOM
                End If
            End If
            Try
                ' ProgID resolution is cached in resolvedPIDs, keyed by the text as requested. A
                ' version-suffixed ProgID is shortened by GetResolvedPID when its unversioned form
                ' has a CurVer key; otherwise CaseCorrectPID replaces it with the registry's
                ' spelling. The result becomes currentpid, and a request without a PID inherits
                ' currentpid from the previous call.
                If RequestInfo.PID <> "" Then
                    If resolvedPIDs.ContainsKey(RequestInfo.PID) Then
                        RequestInfo.PID = resolvedPIDs(RequestInfo.PID)
                    Else
                        Dim oldpid As String = RequestInfo.PID
                        If Not GetResolvedPID(RequestInfo.PID) Then
                            RequestInfo.PID = CaseCorrectPID(RequestInfo.PID)
                        End If
                        resolvedPIDs.Add(oldpid, RequestInfo.PID)
                    End If

                    currentpid = RequestInfo.PID
                Else
                    RequestInfo.PID = currentpid
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            ' useSameDir places the file next to the one chosen by the previous call (olddir),
            ' named after the preset for CUSTOM requests and after the interface name otherwise.
            If useSameDir Then
                If RequestInfo.Kind = cRequestInfo.specialKind.CUSTOM Then
                    RequestInfo.FileName = IO.Path.Combine(olddir, RequestInfo.preSet & ".xml")
                Else
                    RequestInfo.FileName = IO.Path.Combine(olddir, RequestInfo.Name & ".xml")
                End If
            Else

                ' Host objects get fixed folders under HOSTSPECIFIC for the language runtime, the
                ' script host, HTML and ASP; without a name the file is named after the PID
                ' itself, and HTML also accepts a class name through WMIClass. Everything else
                ' goes to COM\<pid>, WMI\<namespace>\<class> or ADSI\WinNT and ADSI\LDAP, by
                ' request kind.
                If (RequestInfo.PID.ToLower = "err" Or RequestInfo.PID.ToLower = "vbscript") Then
                    If RequestInfo.Kind = cRequestInfo.specialKind.CUSTOM Then
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\LANGUAGES\VBS\" & RequestInfo.preSet & ".xml"
                    Else
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\LANGUAGES\VBS\" & currentpid & ".xml"
                    End If
                ElseIf RequestInfo.PID.ToLower = "wscript" Then
                    If RequestInfo.Name = "" Then
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\WSH\" & currentpid & ".xml"
                    Else
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\WSH\" & RequestInfo.Name & ".xml"
                    End If
                ElseIf RequestInfo.PID.ToLower = "html" Or RequestInfo.PID.ToLower = "html2" Then
                    If RequestInfo.Name = "" Then
                        If RequestInfo.WMIClass = "" Then
                            RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\HTML\" & currentpid & ".xml"
                        Else
                            RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\HTML\" & RequestInfo.WMIClass & ".xml"
                        End If
                    Else
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\HTML\" & RequestInfo.Name & ".xml"
                    End If
                ElseIf RequestInfo.PID.ToLower = "asp1" Or RequestInfo.PID.ToLower = "asp2" Or RequestInfo.PID.ToLower = "asp3" Then
                    If RequestInfo.Name = "" Then
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\ASP\" & currentpid & ".xml"
                    Else
                        RequestInfo.FileName = DIR_XML & "\HOSTSPECIFIC\HOSTS\ASP\" & RequestInfo.Name & ".xml"
                    End If
                Else
                    If RequestInfo.Name = "" Then
                        ' A COM request without a name is saved as <pid>.xml inside its own PID
                        ' folder.
                        RequestInfo.FileName = DIR_XML & "\COM\" & currentpid & "\" & currentpid & ".xml"
                    Else
                        If RequestInfo.Kind = cRequestInfo.specialKind.WMI Then
                            RequestInfo.FileName = DIR_XML & "\WMI\" & RequestInfo.WMINamespace & "\" & RequestInfo.WMIClass & "\" & RequestInfo.WMIClass & ".xml"
                        ElseIf RequestInfo.Kind = cRequestInfo.specialKind.WINNT Then
                            RequestInfo.FileName = DIR_XML & "\ADSI\WinNT\" & RequestInfo.Name & ".xml"
                        ElseIf RequestInfo.Kind = cRequestInfo.specialKind.LDAP Then
                            RequestInfo.FileName = DIR_XML & "\ADSI\LDAP\" & RequestInfo.Name & ".xml"
                        ElseIf RequestInfo.Kind = cRequestInfo.specialKind.CUSTOM Then
                            RequestInfo.FileName = DIR_XML & "\COM\" & currentpid & "\" & RequestInfo.preSet & ".xml"
                        Else
                            RequestInfo.FileName = DIR_XML & "\COM\" & currentpid & "\" & RequestInfo.Name & ".xml"
                        End If
                    End If
                End If
                ' Remembered so a later useSameDir call can place related files in the same
                ' folder.
                olddir = IO.Path.GetDirectoryName(RequestInfo.FileName)
            End If

            ' Published through the shared xmlfilepathname and the optional ByRef xmlfile, so
            ' callers learn the path even when generation then fails.
            xmlfilepathname = RequestInfo.FileName
            xmlfile = RequestInfo.FileName

            ' Each output folder carries an info.ini describing its source library;
            ' GenerateXMLTypelib writes it only when the file is missing.
            Dim infofile As String = IO.Path.Combine(IO.Path.GetDirectoryName(RequestInfo.FileName), "info.ini")

            ' Missing file: generate it. In non-persist mode, when a DIR_XML\<currentpid> folder
            ' already exists, the generator's result is returned as is, skipping the not-found and
            ' empty-table checks and the schema caching below.
            If Not FileIO.FileSystem.FileExists(RequestInfo.FileName) Then

                'File Not found
                If Not PERSIST_OBJECT Then
                    If FileIO.FileSystem.DirectoryExists(IO.Path.Combine(DIR_XML, currentpid)) Then
                        'Skip update in NON PERSIST Mode
                        Dim skipdataset As cReturnTypelib  'Just for passing the xmlfilename back
                        skipdataset = GenerateXMLTypelib(RequestInfo, False, infofile)
                        locked = False

                        Return skipdataset
                    End If
                End If

                ' GenerateXMLTypelib returns Nothing for an empty search file name and at the end
                ' of its persist-mode export loop; a fresh result object stands in then, and its
                ' empty DataSet leads to err_Unknown_ADSIClass below.
                Dim returnvalue As cReturnTypelib
                returnvalue = GenerateXMLTypelib(RequestInfo, False, infofile)
                If returnvalue Is Nothing Then returnvalue = New cReturnTypelib
                If returnvalue.Err = cReturnTypelib.Errorcode.err_typelib_not_found Then
                    locked = False

                    Return returnvalue
                End If
                If returnvalue.DataSet Is Nothing Then
                    returnvalue.Err = cReturnTypelib.Errorcode.err_Unknown_ADSIClass
                    locked = False

                    Return returnvalue
                End If
                ' The first generated DataSet fixes the schema kept in xmlSchemaStream; later
                ' loads of saved files take their table and string columns from it.
                If xmlSchemaStream Is Nothing Then
                    xmlSchemaStream = New MemoryStream
                    returnvalue.DataSet.WriteXmlSchema(xmlSchemaStream)
                End If

                GetObjectXML = returnvalue

            Else

                'A previously saved typelib
                Dim result As New DataSet

                ' Saved file: if no generation has run yet, the shared schema is created from an
                ' empty CreateNewDatabase table; it is rewound and applied before reading, so the
                ' file's values load into the expected Typelib columns.
                If xmlSchemaStream Is Nothing Then
                    xmlSchemaStream = New MemoryStream
                    CreateNewDatabase().WriteXmlSchema(xmlSchemaStream)
                End If
                xmlSchemaStream.Position = 0
                result.ReadXmlSchema(xmlSchemaStream)

                Dim table As DataTable
                ' BeginLoadData suspends notifications, index maintenance and constraints on each
                ' table while ReadXml fills it; EndLoadData turns them back on once loading is
                ' complete.
                For Each table In result.Tables
                    table.BeginLoadData()
                Next

                result.ReadXml(RequestInfo.FileName)

                For Each table In result.Tables
                    table.EndLoadData()
                Next


                Dim returnvalue As New cReturnTypelib
                returnvalue.DataSet = result
                ' err_loaded_from_file tells the caller the table came from disk rather than from
                ' a fresh export.
                returnvalue.Err = cReturnTypelib.Errorcode.err_loaded_from_file
                GetObjectXML = returnvalue

            End If

            Finally
                ' Runs on every exit path, including the early returns inside the Try, so the
                ' guard cannot stay set after an exception.
                locked = False
            End Try

        End Function

        ''' <summary>
        ''' Folder of the last path chosen by GetObjectXML without useSameDir; empty until such a
        ''' call has run.
        ''' </summary>
        Private olddir As String = ""

        ''' <summary>
        ''' Queue of referenced types still to export, each entry "interface&lt;TAB&gt;library
        ''' file&lt;TAB&gt;GUIDName" as built by AddToDo; cleared at the start of each persist-mode
        ''' generation.
        ''' </summary>
        Public collToDo As New Collection
        ''' <summary>
        ''' Set of interface-name-plus-file keys already queued, so AddToDo queues each referenced
        ''' type only once per generation.
        ''' </summary>
        Public interfaceChecker As New SortedList
        ''' <summary>
        ''' Lowercased member names already written to the current table; reset by ExportToXML and
        ''' GetClassPrototype so that, when several interfaces are merged, only the first member
        ''' with a given name is kept.
        ''' </summary>
        Private doublechecker As SortedList

        ''' <summary>
        ''' Finds and loads the type library for a request, writes info.ini for a new folder and
        ''' exports the requested interface. In non-persist mode it exports one file, records the
        ''' request in an INI section named after that file, and returns its DataSet. In persist
        ''' mode it exports the interface and then every referenced type queued by AddToDo,
        ''' returning a DataSet only when the name equals the PID and Nothing otherwise.
        ''' </summary>
        Private Function GenerateXMLTypelib(ByVal RequestInfo As cRequestInfo, Optional ByVal DO_ALL As Boolean = False, Optional ByVal inffile As String = "") As cReturnTypelib

            Dim mydataSet As DataSet
            Dim returnvalue As New cReturnTypelib

            Dim searchfilename As String
            ' Cache of loaded TypeLibInfo objects keyed by lowercased file path, so the export
            ' loop loads each library only once.
            Dim ht As New SortedList

            ' Alias resolution is switched off on the shared ti object; GetArgs,
            ' ProduceDefaultValue and isEnum follow alias types themselves.
            ti.ResolveAliases = False

            ' Host PIDs map to fixed library files and default interface names, while a name given
            ' by the request is kept. Other PIDs use RequestInfo.Typelib when it is set, else
            ' GetTypelib, which also fills p_defaultinterface and p_eventinterface used further
            ' down.
            If RequestInfo.PID.ToLower = "vbscript" Then
                searchfilename = "vbscript.dll"
                If RequestInfo.Name = "" Then RequestInfo.Name = "GlobalObj"
            ElseIf RequestInfo.PID.ToLower = "wscript" Then
                searchfilename = "wscript.exe"
                If RequestInfo.Name = "" Then RequestInfo.Name = "IHost"
            ElseIf RequestInfo.PID.ToLower = "wmi" Then
                searchfilename = "wbemdisp.tlb"
                If RequestInfo.Name = "" Then RequestInfo.Name = g_wmi_iface
            ElseIf RequestInfo.PID.ToLower = "html" Then
                searchfilename = "mshtml.tlb"
                If RequestInfo.Name = "" Then
                    If RequestInfo.WMIClass = "" Then
                        RequestInfo.Name = "HTMLDocument"
                    Else
                        RequestInfo.Name = RequestInfo.WMIClass
                    End If
                End If
            ElseIf RequestInfo.PID.ToLower = "html2" Then
                searchfilename = "mshtml.tlb"
                If RequestInfo.Name = "" Then RequestInfo.Name = "HTMLWindow2"
            ElseIf RequestInfo.PID.ToLower = "asp1" Then
                ' %windir% is expanded by ExpandEnvironmentVariables below, before the file is
                ' loaded.
                searchfilename = "%windir%\system32\inetsrv\asp.dll"
                If RequestInfo.Name = "" Then RequestInfo.Name = "Server"
            ElseIf RequestInfo.PID.ToLower = "asp2" Then
                searchfilename = "%windir%\system32\inetsrv\asp.dll"
                If RequestInfo.Name = "" Then RequestInfo.Name = "Response"
            ElseIf RequestInfo.PID.ToLower = "asp3" Then
                searchfilename = "%windir%\system32\inetsrv\asp.dll"
                If RequestInfo.Name = "" Then RequestInfo.Name = "Request"
            Else
                If RequestInfo.Typelib = "" Then
                    searchfilename = GetTypelib(RequestInfo.PID).Typelib
                Else
                    searchfilename = RequestInfo.Typelib
                End If
                ' No library file found for a COM ProgID: report err_typelib_not_found before any
                ' event is raised.
                If searchfilename = "" Then
                    returnvalue = New cReturnTypelib
                    returnvalue.Err = cReturnTypelib.Errorcode.err_typelib_not_found
                    Return returnvalue
                End If
            End If
            If searchfilename = "" Then Return Nothing
            Application.DoEvents()

            ' TypeLibInfoFromFile raises a COM error for a missing or unreadable file; On Error
            ' Resume Next turns that into a check of Err.Number and an err_typelib_not_found
            ' result.
            On Error Resume Next


            searchfilename = Environment.ExpandEnvironmentVariables(searchfilename)

            Dim typelibinfo As TypeLibInfo = ti.TypeLibInfoFromFile(searchfilename)
            If Err.Number Then
                returnvalue.Err = cReturnTypelib.Errorcode.err_typelib_not_found
                Return returnvalue
            End If


            On Error GoTo 0

            RaiseEvent onGenerateBegin()

            ' No interface requested: use the default interface found by GetTypelib. For
            ' shell32.dll a bare IShellDispatch is upgraded to IShellDispatch4, except on OS
            ' version 5.0, where IShellDispatch is kept.
            If RequestInfo.Name = "" Then
                If IO.Path.GetFileName(searchfilename).ToLower = "shell32.dll" Then
                    If p_defaultinterface.ToLower = "ishelldispatch" Then
                        RequestInfo.Name = "IShellDispatch4"
                        If Environment.OSVersion.Version.Major = 5 And Environment.OSVersion.Version.Minor = 0 Then
                            RequestInfo.Name = "IShellDispatch"
                        End If
                    Else
                        RequestInfo.Name = p_defaultinterface
                    End If
                Else
                    RequestInfo.Name = p_defaultinterface
                End If
            End If

            ' info.ini is written only when missing, after creating its folder: source file, PID,
            ' default interface (the request name when none was found), event interface and a date
            ' stamp in year-month-day form without zero padding, e.g. 2-digit months only when
            ' needed.
            If inffile <> "" Then
                If Not FileIO.FileSystem.FileExists(inffile) Then
                    Dim dirx As String = IO.Path.GetDirectoryName(inffile)
                    If Not FileIO.FileSystem.DirectoryExists(dirx) Then
                        FileIO.FileSystem.CreateDirectory(dirx)
                    End If
                    WriteINIString("Source", "Typelib", searchfilename, inffile)
                    WriteINIString("Source", "PID", RequestInfo.PID, inffile)

                    If p_defaultinterface <> "" Then
                        WriteINIString("Interfaces", "Default", p_defaultinterface, inffile)
                    Else
                        WriteINIString("Interfaces", "Default", RequestInfo.Name, inffile)
                    End If

                    WriteINIString("Interfaces", "Event", p_eventinterface, inffile)
                    WriteINIString("Source", "Timestamp", Year(Now) & "-" & DateAndTime.Month(Now) & "-" & DateAndTime.Day(Now), inffile)
                End If
            End If

            ' Non-persist mode: export once to RequestInfo.FileName and add an INI section named
            ' after that file's base name with library, interface, kind and PID, plus class and
            ' namespace for WMI, LDAP and WinNT requests; a Nothing DataSet becomes
            ' err_typelib_not_found.
            If Not PERSIST_OBJECT Then
                returnvalue.DataSet = ExportToXML(RequestInfo.FileName, typelibinfo, RequestInfo)
                If returnvalue.DataSet Is Nothing Then returnvalue.Err = cReturnTypelib.Errorcode.err_typelib_not_found

                Dim fileguid As String = IO.Path.GetFileNameWithoutExtension(RequestInfo.FileName)
                If RequestInfo.Typelib = "" Then
                    WriteINIString(fileguid, "TypeLib", searchfilename, inffile)
                Else
                    WriteINIString(fileguid, "TypeLib", RequestInfo.Typelib, inffile)
                End If

                WriteINIString(fileguid, "Interface", RequestInfo.Name, inffile)
                WriteINIString(fileguid, "Kind", RequestInfo.Kind, inffile)
                WriteINIString(fileguid, "PID", RequestInfo.PID, inffile)
                If RequestInfo.Kind = cRequestInfo.specialKind.WMI Then
                    WriteINIString(fileguid, "Class", RequestInfo.WMIClass, inffile)
                    WriteINIString(fileguid, "Namespace", RequestInfo.WMINamespace, inffile)
                ElseIf RequestInfo.Kind = cRequestInfo.specialKind.LDAP Then
                    WriteINIString(fileguid, "Class", RequestInfo.WMIClass, inffile)
                    WriteINIString(fileguid, "Namespace", RequestInfo.WMINamespace, inffile)
                ElseIf RequestInfo.Kind = cRequestInfo.specialKind.WINNT Then
                    WriteINIString(fileguid, "Class", RequestInfo.WMIClass, inffile)
                    WriteINIString(fileguid, "Namespace", RequestInfo.WMINamespace, inffile)
                End If

                RaiseEvent onGenerateEnd()
                Application.DoEvents()
                Return returnvalue

            End If

            ' Persist mode raises onGenerateEnd before its exports, clears the to-do queue and its
            ' key set, and seeds the library cache with the main file.
            RaiseEvent onGenerateEnd()

            Dim aim As String = RequestInfo.FileName

            collToDo.Clear()
            interfaceChecker.Clear()

            ht.Add(searchfilename.ToLower, typelibinfo)

            Application.DoEvents()

            ' A request whose name equals its PID, compared case-insensitively, exports the main
            ' file only and returns its DataSet without processing referenced types.
            If RequestInfo.Name.ToLower = RequestInfo.PID.ToLower Then

                '# Export default if called only via PID
                returnvalue.DataSet = ExportToXML(aim, typelibinfo, RequestInfo)

                Return returnvalue
            End If

            ' The main export fills collToDo through PrototypeMember and GetArgs; its DataSet is
            ' not returned on this path.
            ExportToXML(aim, typelibinfo, RequestInfo)

            Dim docf As Long = 0

            Dim todo As String
            ' Each queued entry is split on tabs into interface name, library file and GUIDName;
            ' the library comes from ht or is loaded and cached, and the interface is exported to
            ' DIR_XML\<PID>\<GUIDName>.xml. RequestInfo.Name is overwritten per entry, so the
            ' caller's request object ends up naming the last queued type.
            For Each todo In collToDo
                docf += 1


                Dim sp() As String = Split(todo, vbTab)
                If ht.ContainsKey(sp(1).ToLower) Then
                    typelibinfo = ht.Item(sp(1).ToLower)
                Else
                    typelibinfo = ti.TypeLibInfoFromFile(sp(1))
                    ht.Add(sp(1).ToLower, typelibinfo)
                End If

                Application.DoEvents()

                aim = DIR_XML & "\" & RequestInfo.PID & "\" & sp(2) & ".xml"

                RequestInfo.Name = sp(0)

                ' Both branches export the same way; only when the interface name equals the file
                ' stem is the DataSet kept in mydataSet.
                If RequestInfo.Name.ToLower = sp(2).ToLower Then
                    mydataSet = ExportToXML(aim, typelibinfo, RequestInfo)
                Else
                    ExportToXML(aim, typelibinfo, RequestInfo)
                End If
                todo = todo.Remove(1)

            Next

            ht = Nothing

            Application.DoEvents()

            ' After the queued exports the generated files stay on disk at their paths, and
            ' Nothing is returned to GetObjectXML.
            Return Nothing


        End Function

        ''' <summary>
        ''' Loads the file as a type library and reports whether any of its interfaces or coclasses
        ''' carries the given GUID; load or enumeration errors are logged and give False.
        ''' </summary>
        Private Function FindInterfaceInTypelib(ByVal filename As String, ByVal guid As String) As Boolean
            FindInterfaceInTypelib = False

            Try
                Dim qq As TypeInfo

                Dim tlbinfo As TypeLibInfo = ti.TypeLibInfoFromFile(filename)

                For Each qq In tlbinfo.Interfaces
                    If qq.GUID = guid Then
                        FindInterfaceInTypelib = True
                        Exit Function
                    End If
                Next
                For Each qq In tlbinfo.CoClasses
                    If qq.GUID = guid Then
                        FindInterfaceInTypelib = True
                        Exit Function
                    End If
                Next

                tlbinfo = Nothing

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        End Function

        ''' <summary>
        ''' Returns the CLSID string registered for the ProgID: a CurVer key first redirects to the
        ''' current versioned ProgID, then the default value of &lt;ProgID&gt;\CLSID is read.
        ''' Returns an empty string when no CLSID key exists.
        ''' </summary>
        Private Function GetInterfaceForProgID(ByVal progid As String) As String


            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey(progid & "\CurVer", False)
            If Not key Is Nothing Then
                progid = key.GetValue("")
                key.Close()
            End If

            GetInterfaceForProgID = ""

            key = Registry.ClassesRoot.OpenSubKey(progid & "\CLSID", False)
            If key Is Nothing Then
                Exit Function
            End If

            GetInterfaceForProgID = key.GetValue("").ToString

            key.Close()

        End Function

        ''' <summary>
        ''' Finds the library file for a CLSID in three steps, stopping at the first that yields a
        ''' path: the CLSID's TypeLib GUID resolved by FindTypelib (also stored in p_tlibguid), a
        ''' fixed substitute typelib GUID for one specific CLSID, and finally the class's own server
        ''' file. Returns an empty string when all of them fail.
        ''' </summary>
        Public Function GetTypelibFromCLSID(ByVal clsid As String, Optional ByVal doublecheck As Boolean = True) As String

            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\TypeLib", False)
            GetTypelibFromCLSID = ""

            If Not key Is Nothing Then
                Dim svalue As String = key.GetValue("")
                key.Close()
                p_tlibguid = svalue

                GetTypelibFromCLSID = FindTypelib(svalue)
                If GetTypelibFromCLSID <> "" Then
                    Exit Function
                End If
            End If

            If clsid = "{3F4DACA4-160D-11D2-A8E9-00104B365C9F}" Then
                GetTypelibFromCLSID = FindTypelib("{3F4DACA7-160D-11D2-A8E9-00104B365C9F}") 'webex wmi bug
                If GetTypelibFromCLSID <> "" Then
                    Exit Function
                End If
            End If

            ' InprocServer32 is preferred; LocalServer32 is read only when no in-process entry
            ' exists.
            key = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
            If key Is Nothing Then
                key = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\LocalServer32")
            End If
            If key Is Nothing Then Exit Function

            Dim filename As String = key.GetValue("")
            key.Close()
            If filename <> "" Then
                ' With doublecheck the server file is accepted only if it loads as a type library
                ' and contains the CLSID among its interfaces or coclasses; load errors are
                ' swallowed and the result stays empty. Without it the path is returned unchecked,
                ' as the LDAP extension lookup in ExportToXML requests.
                If doublecheck Then
                    'NO BREAKING DOUBLECHECK
                    On Error Resume Next
                    Dim tlbinfo As TypeLibInfo = ti.TypeLibInfoFromFile(filename)
                    If Err.Number = 0 Then
                        If FindInterfaceInTypelib(filename, clsid) Then
                            GetTypelibFromCLSID = filename
                        End If
                    End If
                    tlbinfo = Nothing
                Else
                    GetTypelibFromCLSID = filename
                End If
            End If

        End Function

        ''' <summary>
        ''' Walks HKCR\&lt;parent&gt;\&lt;name&gt; recursively; at each subkey named win32 its
        ''' default value is taken as a library path and stored as path to registry key, keeping the
        ''' first key for a path. For a typelib GUID this collects entries such as
        ''' TYPELIB\{guid}\1.0\0\win32 from every installed version and locale.
        ''' </summary>
        Private Sub SearchForKeys(ByVal parent As String, ByVal name As String, ByRef mycollection As SortedList)
            Dim subkey As String
            parent = parent & "\" & name
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(parent, False)
            If Not key Is Nothing Then
                If name.ToLower = "win32" Then
                    Dim dirtyfilename As String = key.GetValue("")
                    If dirtyfilename <> "" Then
                        If Not mycollection.ContainsKey(dirtyfilename) Then
                            mycollection.Add(dirtyfilename, parent)
                        End If
                    End If
                Else
                    Dim subkeys As String() = key.GetSubKeyNames
                    For Each subkey In subkeys
                        SearchForKeys(parent, subkey, mycollection)
                    Next
                End If
                key.Close()
            End If
        End Sub

        ''' <summary>
        ''' Returns False only when the Scripting.FileSystemObject ProgID maps to a CLSID whose
        ''' InprocServer32 file name is scrrun.dll; a missing ProgID, a missing server key or any
        ''' other file name returns True.
        ''' </summary>
        Public Function AVActive() As Boolean

            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey("Scripting.FileSystemObject\CLSID")
            If key Is Nothing Then
                Return True
            End If
            Dim clsid As String = key.GetValue("")
            key.Close()
            key = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
            If key Is Nothing Then Return True
            Dim Value As String = key.GetValue("")
            key.Close()
            If IO.Path.GetFileName(Value).ToLower <> "scrrun.dll" Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Resolves a ProgID to a type library path, trying in order the registry TypeLib of its
        ''' CLSID, a fixed table of well-known ProgIDs, and the IFace table of dsDataSetIface.
        ''' Registry and table candidates must pass ExamineTLib, which also fills p_defaultinterface
        ''' and p_eventinterface; the IFace fallback is accepted without that check. ErrorCode 1
        ''' means no CLSID, 3 means no library found.
        ''' </summary>
        Public Function GetTypelib(ByVal pid As String, Optional ByVal doSearch As Boolean = True) As GetTypeLibInfo

            '# get path from windows registry
            Dim retinfo As New GetTypeLibInfo
            Dim defaultInterface As String

            ' Cleared first, so after a failed lookup the fields hold no values from an earlier
            ' ProgID.
            p_defaultinterface = ""
            p_eventinterface = ""
            p_tlibguid = ""

            defaultInterface = GetInterfaceForProgID(pid)

            If defaultInterface = "" Then
                retinfo.ErrorCode = 1
                GetTypelib = retinfo
                Exit Function
            End If


            p_defaultinterface = defaultInterface

            ' doSearch is passed on as GetTypelibFromCLSID's doublecheck;
            ' RemoveIllegalPathComponents strips quotes and trailing switches from the registered
            ' value.
            retinfo.Typelib = RemoveIllegalPathComponents(GetTypelibFromCLSID(defaultInterface, doSearch))
            If retinfo.Typelib <> "" Then
                If ExamineTLib(retinfo.Typelib, defaultInterface) Then Return retinfo
            End If

            '# Get only those of it
            Dim wellknowntypelibs As SortedList


            wellknowntypelibs = GetWellKnownTypelibs()
            ' For the one ProgID present in both fixed tables, a library that lacks the CLSID can
            ' still be accepted when it contains the fallback interface GUID from
            ' GetWellKnownInterfaces.
            If wellknowntypelibs.ContainsKey(pid.ToLower) Then
                retinfo.Typelib = RemoveIllegalPathComponents(FindTypelib(wellknowntypelibs.Item(pid.ToLower)))
                If retinfo.Typelib <> "" Then
                    If ExamineTLib(retinfo.Typelib, defaultInterface) Then
                        Return retinfo
                    Else
                        Dim wellknowninterfaces As SortedList = GetWellKnownInterfaces()
                        If wellknowninterfaces.ContainsKey(pid.ToLower) Then
                            If ExamineTLib(retinfo.Typelib, wellknowninterfaces.Item(pid.ToLower)) Then
                                'special condition
                                Return retinfo
                            End If
                        End If
                    End If
                End If
            End If


            ' Last resort: p_defaultinterface still holds the CLSID here and is lowercased to
            ' match the CLSID column; the first matching row's Path is resolved through
            ' FindTypelib.
            If Not dsDataSetIface Is Nothing Then
                Dim drwarr() As DataRow = dsDataSetIface.Tables("IFace").Select("CLSID='" & p_defaultinterface.ToLower & "'")
                If drwarr.Length Then
                    Dim filename As String = CStr(drwarr(0).Item("Path"))
                    retinfo.Typelib = RemoveIllegalPathComponents(FindTypelib(filename))
                    If retinfo.Typelib <> "" Then
                        Return retinfo
                    End If
                End If
            End If

            retinfo.ErrorCode = 3

            Return retinfo

        End Function

        Public ReadOnly Property DefaultInterface() As String
            Get
                Return p_defaultinterface
            End Get
        End Property

        Public ReadOnly Property DefaultEventInterface() As String
            Get
                Return p_eventinterface
            End Get
        End Property
        Public ReadOnly Property TypeLibGUID() As String
            Get
                Return p_tlibguid
            End Get
        End Property

        ''' <summary>
        ''' Maps seven lowercase ProgIDs to typelib GUIDs for FindTypelib; keys must be lowercase
        ''' because GetTypelib looks them up with pid.ToLower. The list is rebuilt on each call.
        ''' </summary>
        Private Function GetWellKnownTypelibs() As SortedList
            Dim wkl As New SortedList
            With wkl
                .Add("word.application", "{00020905-0000-0000-C000-000000000046}")
                .Add("excel.application", "{00020813-0000-0000-C000-000000000046}")
                .Add("access.application", "{4AFFC9A0-5F99-101B-AF4E-00AA003F0F07}")
                .Add("powerpoint.application", "{91493440-5A91-11CF-8700-00AA0060263B}")
                .Add("visio.application", "{00021A98-0000-0000-C000-000000000046}")
                .Add("windowsinstaller.installer", "{000C1092-0000-0000-C000-000000000046}")
                .Add("hnetcfg.fwmgr", "{58FBCF7C-E7A9-467C-80B3-FC65E8FCCA08}")
            End With
            Return wkl
        End Function

        ''' <summary>
        ''' Fallback interface GUIDs per lowercase ProgID, checked by GetTypelib when the library
        ''' from GetWellKnownTypelibs does not contain the CLSID itself.
        ''' </summary>
        Private Function GetWellKnownInterfaces() As SortedList
            Dim wkl As New SortedList
            With wkl
                .Add("hnetcfg.fwmgr", "{4FBE7FE9-4AD1-4D70-BB77-66963016FD09}")
            End With
            Return wkl
        End Function

        ''' <summary>
        ''' Builds one cTypeLibInfo row for a member found through TLI search data: name, help text
        ''' and file, FuncType code, arguments from GetArgs and the return type, queuing referenced
        ''' types through AddToDo and detecting collection-like return types through
        ''' CheckEnumerator. On Error Resume Next covers the whole function, so a member whose
        ''' details cannot be read still yields a row with defaults. Returns Nothing only for an
        ''' invoke-kind combination it has no FuncType for, after showing it in a message box.
        ''' </summary>
        Private Function PrototypeMember(ByVal TLInf As TypeLibInfo, ByVal searchdata As Long, ByVal InvokeKinds As TLI.InvokeKinds, Optional ByVal memberid As Long = -1, Optional ByVal MemberName As String = "", Optional ByVal klammer As String = "(", Optional ByVal argnr As Long = 0, Optional ByVal intface As String = "", Optional ByRef enumeratorindex As SortedList = Nothing) As cTypeLibInfo


            Dim newitemobject As New cTypeLibInfo
            Dim breaker As Boolean
            Dim item As cItemInfo
            Dim retval As cTypeLibInfo = Nothing

            On Error Resume Next


            With TLInf

                ' When bit 4 of the search type is set, the member is treated as a value entry:
                ' FuncType 10 (type_const in InvokeKindEnum) with minf.Value stored as
                ' ReturnDefaultValue.
                breaker = (GetSearchType(searchdata) And 4) <> 0

                'get memberinfo
                On Error Resume Next
                Dim minf As MemberInfo = .GetMemberInfo(searchdata, InvokeKinds, memberid, MemberName)

                'Setup itemobject
                newitemobject.Entry = minf.Name
                newitemobject.Help = minf.HelpString(0)

                Dim hf As String = minf.HelpFile
                ' A help file path that contains a null character is shortened by one character,
                ' which removes a single trailing terminator.
                If InStr(hf, vbNullChar) > 0 Then
                    hf = hf.Substring(0, Len(hf) - 1)
                End If
                newitemobject.HelpFile = hf
                newitemobject.HelpIndex = minf.HelpContext

                Dim hcontext As String = minf.HelpContext
                If Err.Number Then
                End If

                If breaker Then
                    newitemobject.FuncType = 10   'BreakRecord
                ElseIf InvokeKinds = TLI.InvokeKinds.INVOKE_FUNC Or InvokeKinds = TLI.InvokeKinds.INVOKE_EVENTFUNC Then
                    Dim retstx As Object = minf.ReturnType.VarType
                    If Err.Number Then retstx = -1
                    Err.Clear()
                    If InvokeKinds = TLI.InvokeKinds.INVOKE_EVENTFUNC Then newitemobject.isEvent = 1

                    Select Case retstx
                        Case TliVarType.VT_VOID, TliVarType.VT_HRESULT
                            newitemobject.FuncType = 0
                        Case Else
                            newitemobject.FuncType = 1
                    End Select
                Else

                    ' Each Case value below is one Or-combined number, so a Case matches an exact
                    ' set of invoke-kind flags, not any member that merely includes one of them.
                    Select Case InvokeKinds
                        Case TLI.InvokeKinds.INVOKE_PROPERTYGET Or TLI.InvokeKinds.INVOKE_PROPERTYPUT
                            newitemobject.FuncType = 2
                        Case TLI.InvokeKinds.INVOKE_PROPERTYGET Or TLI.InvokeKinds.INVOKE_PROPERTYPUT Or TLI.InvokeKinds.INVOKE_PROPERTYPUTREF
                            newitemobject.FuncType = 3
                        Case TLI.InvokeKinds.INVOKE_PROPERTYGET Or TLI.InvokeKinds.INVOKE_PROPERTYPUTREF
                            newitemobject.FuncType = 4
                        Case TLI.InvokeKinds.INVOKE_PROPERTYGET
                            newitemobject.FuncType = 5
                        Case TLI.InvokeKinds.INVOKE_PROPERTYPUT
                            newitemobject.FuncType = 6
                        Case TLI.InvokeKinds.INVOKE_PROPERTYPUT Or TLI.InvokeKinds.INVOKE_PROPERTYPUTREF
                            newitemobject.FuncType = 7
                        Case Else

                            MessageBoxEx.Show("InvokeKinds=" & InvokeKinds)
                            Return retval

                    End Select


                End If

                ' GetArgs writes the library of the last user-defined argument type back into
                ' newitemobject.Typelib; the return-type code below overwrites it when the return
                ' itself is a user-defined type.
                newitemobject.Arguments = GetArgs(minf.Parameters, newitemobject.Typelib)
                newitemobject.ArgCount = newitemobject.Arguments.Count


                If breaker Then
                    newitemobject.FuncType = 10
                    newitemobject.ReturnDefaultValue = minf.Value.ToString
                    newitemobject.ReturnVarType = minf.ReturnType.VarType
                Else

                    Dim rv As VarTypeInfo = minf.ReturnType
                    Dim varnum As Integer = rv.VarType
                    ' Var type 0, or a value whose set bits all lie inside &H3000, means the
                    ' return is described by TypeInfo rather than by a plain type: enums are named
                    ' "Enum_<name>", other types by their name, the type is queued for export, and
                    ' the return is recorded as VT_DISPATCH.
                    If varnum = 0 Or (varnum And Not &H3000) = 0 Then

                        On Error Resume Next
                        ' If reading TypeInfo raised an error, "?" is stored as the default value
                        ' and no name or queue entry is produced.
                        If rv.TypeInfo IsNot Nothing Then
                            If Err.Number Then
                                newitemobject.ReturnDefaultValue = "?"
                            Else
                                Err.Clear()
                                If isEnum(rv.TypeInfo) Then
                                    newitemobject.GUIDName = "Enum_" & rv.TypeInfo.Name
                                Else
                                    newitemobject.GUIDName = rv.TypeInfo.Name
                                End If

                                ' External types live in another library, so their file is taken
                                ' from TypeLibInfoExternal.ContainingFile instead of the parent of
                                ' the TypeInfo.
                                If rv.IsExternalType Then
                                    AddToDo(rv.TypeInfo.Name, rv.TypeLibInfoExternal.ContainingFile, newitemobject.GUIDName)
                                    newitemobject.Typelib = rv.TypeLibInfoExternal.ContainingFile
                                    varnum = TliVarType.VT_DISPATCH
                                    ' Only argument-less members are checked as collections: if
                                    ' the returned interface has an Item member with parameters,
                                    ' Item's return type becomes the alternate element type and
                                    ' its arguments, all optional, replace this member's empty
                                    ' list.
                                    If newitemobject.ArgCount = 0 Then
                                        item = CheckEnumerator(enumeratorindex, newitemobject.Typelib, rv.TypeInfo.Name)
                                        If item.isEnumerator Then
                                            newitemobject.isEnumerator = 1
                                            newitemobject.AlternateTypelib = item.Typelib
                                            If item.isEnum Then
                                                newitemobject.AlternateGUIDName = "Enum_" & item.ReturnValue
                                            Else
                                                newitemobject.AlternateGUIDName = item.ReturnValue
                                            End If
                                            newitemobject.AlternateReturnVarType = item.ReturnType
                                            newitemobject.Arguments = item.Arguments
                                            newitemobject.ArgCount = item.Arguments.Count
                                        End If
                                    End If
                                Else
                                    AddToDo(rv.TypeInfo.Name, rv.TypeInfo.Parent.ContainingFile, newitemobject.GUIDName)
                                    newitemobject.Typelib = rv.TypeInfo.Parent.ContainingFile
                                    varnum = TliVarType.VT_DISPATCH
                                    Err.Clear()
                                    If newitemobject.ArgCount = 0 Then
                                        item = CheckEnumerator(enumeratorindex, newitemobject.Typelib, rv.TypeInfo.Name)
                                        If item.isEnumerator Then
                                            newitemobject.isEnumerator = 1
                                            newitemobject.AlternateTypelib = item.Typelib
                                            If item.isEnum Then
                                                newitemobject.AlternateGUIDName = "Enum_" & item.ReturnValue
                                            Else
                                                newitemobject.AlternateGUIDName = item.ReturnValue
                                            End If
                                            newitemobject.AlternateReturnVarType = item.ReturnType
                                            newitemobject.Arguments = item.Arguments
                                            newitemobject.ArgCount = item.Arguments.Count
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' Plain types: 12, 24 and 25 get no name; values with bits in &H3000
                        ' become VT_DISPATCH; dispatch values, alone or as arrays, are named by
                        ' TypeName of the typed variant, falling back to "(Unknown)" when that
                        ' fails.
                        Select Case varnum
                            Case 12, 24, 25 'vtvariant, vbhresult
                                'do nothing
                            Case Else

                                Dim strx As String

                                On Error Resume Next
                                strx = "(Unknown)"
                                strx = TypeName(rv.TypedVariant)
                                Err.Clear()

                                If (varnum And &H3000) <> 0 Then
                                    varnum = TliVarType.VT_DISPATCH
                                Else
                                    Select Case varnum And Not TliVarType.VT_ARRAY

                                        Case TliVarType.VT_EMPTY
                                            newitemobject.GUIDName = "Empty"
                                        Case TliVarType.VT_NULL
                                            newitemobject.GUIDName = "Null"
                                        Case TliVarType.VT_I2, TliVarType.VT_I4, TliVarType.VT_R4, TliVarType.VT_R8, TliVarType.VT_CY, TliVarType.VT_DATE, TliVarType.VT_BSTR, TliVarType.VT_ERROR, TliVarType.VT_BOOL, TliVarType.VT_VARIANT, TliVarType.VT_UNKNOWN, TliVarType.VT_UI1
                                            'trivialcases
                                        Case TliVarType.VT_DISPATCH, TliVarType.VT_DISPATCH Or TliVarType.VT_ARRAY
                                            newitemobject.GUIDName = strx
                                    End Select
                                End If

                        End Select
                    End If
                    ' For user-defined and &H3000 cases this records VT_DISPATCH; plain types keep
                    ' their original var type, array bit included.
                    newitemobject.ReturnVarType = varnum
                    rv = Nothing
                End If

                'Special Cases
                Select Case IO.Path.GetFileName(TLInf.ContainingFile.ToLower)
                    Case "vbscript.dll"
                        Select Case minf.Name.ToLower
                            ' CreateObject's first argument is typed as the Enum_PID list and an
                            ' optional ByVal string argument named Server is appended, raising
                            ' ArgCount to 2.
                            Case "createobject"
                                With newitemobject.Arguments.Item(1)
                                    .Name = "PID"
                                    .GUIDName = "Enum_PID"
                                    .VarType = TliVarType.VT_BSTR
                                End With
                                Dim ca As New cTypeLibArgInfo
                                With ca
                                    .Name = "Server"
                                    .DefaultValue = ""
                                    .FuncType = 6
                                    .isByVal = True
                                    .isOptional = True
                                    .VarType = TliVarType.VT_BSTR
                                End With
                                newitemobject.Arguments.Add(ca)
                                newitemobject.ArgCount = 2

                            ' The names "Enum_GlobalObj:Buttons" and "Enum_GlobalObj:ClickResult"
                            ' are later requested through GetObjectXML, which splits them into the
                            ' GlobalObj interface and a preset that AddCommonTypelib uses as a
                            ' whitelist.
                            Case "msgbox"
                                With newitemobject.Arguments.Item(2)
                                    .Name = "ButtonConst"
                                    .GUIDName = "Enum_GlobalObj:Buttons"
                                    .VarType = TliVarType.VT_I2
                                End With
                                newitemobject.GUIDName = "Enum_GlobalObj:ClickResult"
                                newitemobject.Typelib = "vbscript.dll"
                        End Select

                    ' Directory-service overrides: DiscretionaryACL is presented as a collection
                    ' of AccessControlEntry objects, GetSecurityDescriptor as returning an object,
                    ' and Get's first argument as the name-type enum.
                    Case "activeds.tlb"
                        Select Case minf.Name.ToLower
                            Case "discretionaryacl"
                                newitemobject.GUIDName = "AccessControlList"
                                newitemobject.AlternateGUIDName = "AccessControlEntry"
                                newitemobject.AlternateReturnVarType = TliVarType.VT_DISPATCH
                                newitemobject.AlternateTypelib = newitemobject.Typelib
                                newitemobject.isEnumerator = True
                            Case "getsecuritydescriptor"
                                newitemobject.GUIDName = "SecurityDescriptor"
                                newitemobject.ReturnVarType = TliVarType.VT_DISPATCH
                            Case "get"
                                With newitemobject.Arguments.Item(1)
                                    .Name = "Type"
                                    .GUIDName = "Enum_ADS_NAME_TYPE_ENUM"
                                    .VarType = TliVarType.VT_I2
                                End With
                                newitemobject.Typelib = "activeds.tlb"
                        End Select

                    Case "capicom.dll"
                        Select Case minf.Name.ToLower
                            Case "item"
                                newitemobject.GUIDName = "ICertificate"
                                newitemobject.ReturnVarType = TliVarType.VT_DISPATCH
                        End Select

                    Case "wshom.ocx"
                        Select Case minf.Name.ToLower
                            Case "createshortcut"
                                newitemobject.GUIDName = "IWshShortcut"
                                newitemobject.ReturnVarType = TliVarType.VT_DISPATCH
                        End Select

                    ' Shell folder types are upgraded to later numbered interfaces (Folder to
                    ' Folder3, FolderItem to FolderItem2, IShellDispatch to IShellDispatch4)
                    ' before BrowseForFolder and GetLink receive fixed return types.
                    Case "shell32.dll"

                        Dim sn As String = minf.Name
                        If newitemobject.GUIDName IsNot Nothing Then
                            If newitemobject.GUIDName.ToLower = "folder" Then
                                newitemobject.GUIDName = "Folder3"
                            ElseIf newitemobject.GUIDName.ToLower = "folderitem" Then
                                newitemobject.GUIDName = "FolderItem2"
                            ElseIf newitemobject.GUIDName.ToLower = "ishelldispatch" Then
                                newitemobject.GUIDName = "IShellDispatch4"
                            End If
                        End If

                        Select Case minf.Name.ToLower
                            Case "browseforfolder"
                                newitemobject.GUIDName = "Folder3"
                            Case "getlink"
                                newitemobject.GUIDName = "IShellLinkDual2"

                        End Select


                    ' InstancesOf's first argument is typed as the Enum_WMI list so it can offer
                    ' class names.
                    Case "wbemdisp.tlb"
                        Select Case minf.Name.ToLower
                            Case "instancesof"
                                With newitemobject.Arguments.Item(1)
                                    .Name = "WMI Class Name"
                                    .GUIDName = "Enum_WMI"
                                    .VarType = TliVarType.VT_BSTR
                                End With
                        End Select

                End Select

                ' When the containing file name ends in vbscript.dll\2 or \3, Execute and Item are
                ' given the MatchCollection and Match types from that same file.
                If TLInf.ContainingFile.ToLower.EndsWith("vbscript.dll\3") Or TLInf.ContainingFile.ToLower.EndsWith("vbscript.dll\2") Then
                    Select Case minf.Name.ToLower

                        Case "execute"
                            newitemobject.GUIDName = "MatchCollection"
                            newitemobject.Typelib = TLInf.ContainingFile
                        Case "item"
                            newitemobject.GUIDName = "Match"
                            newitemobject.Typelib = TLInf.ContainingFile
                    End Select
                End If

                retval = newitemobject
                minf = Nothing

            End With

            Return retval

        End Function


        ''' <summary>
        ''' Decides whether the named interface in a library behaves like a collection, caching one
        ''' cItemInfo per lowercased library path plus interface name (e.g. "c:\lib.dll" and "items"
        ''' give "c:\lib.dllitems"). If the interface or its Item member cannot be found, or Item
        ''' has no parameters, an empty cItemInfo is cached. Otherwise the cache holds Item's
        ''' arguments, all made optional, its return type name and var type, whether that type is an
        ''' enum, and the return type's library, or the given library when none is reported.
        ''' </summary>
        Private Function CheckEnumerator(ByRef enumerator As SortedList, ByVal tlib As String, ByVal name As String) As cItemInfo
            ' The index is ByRef and created on first use, so one SortedList serves all members
            ' exported by one AddCommonTypelib call.
            If enumerator Is Nothing Then enumerator = New SortedList
            Dim idx As String = tlib.ToLower & name.ToLower
            If Not enumerator.ContainsKey(idx) Then
                ' A separate TLI application object is created for each uncached lookup instead of
                ' the shared ti.
                Dim aie As New TLIApplicationClass()
                Dim item As New cItemInfo
                Dim tlb As TypeLibInfo = aie.TypeLibInfoFromFile(tlib)
                Dim argx As cTypeLibArgInfo
                Dim rv As cItemRVInfo
                On Error Resume Next
                Dim it As MemberInfo = tlb.Interfaces.NamedItem(name).GetMember("Item")

                If Err.Number Then
                    enumerator.Add(idx, item)
                Else
                    If it.Parameters.Count = 0 Then
                        enumerator.Add(idx, item)
                    Else
                        item.isEnum = isEnum(it.ReturnType.TypeInfo)
                        item.Arguments = GetArgs(it.Parameters, item.Typelib)
                        item.isEnumerator = True
                        For Each argx In item.Arguments
                            argx.isOptional = True
                        Next
                        rv = GetReturnValue(it.ReturnType)
                        If rv.TypeLib <> "" Then
                            item.Typelib = rv.TypeLib
                        Else
                            item.Typelib = tlib
                        End If
                        item.ReturnValue = rv.name
                        item.ReturnType = rv.VarType
                        enumerator.Add(idx, item)
                    End If
                End If
                On Error GoTo 0

            End If
            Return enumerator(idx)
        End Function


        ''' <summary>
        ''' Formats an optional argument's default value as script text. Without type information,
        ''' strings are quoted (abc becomes "abc", empty becomes ""), objects become Nothing,
        ''' Booleans print as is, dates are wrapped in # unless they equal OLE date 0, and other
        ''' values print as numbers. With type information an enum default is replaced by the name
        ''' of the member whose value matches, e.g. 2 becomes the member whose Value is 2; no match
        ''' gives an empty string.
        ''' </summary>
        Private Function ProduceDefaultValue(ByVal DefVal As Object, ByVal ti As TypeInfo) As String
            Dim l As Long, m As MemberInfo
            ProduceDefaultValue = ""

            If ti Is Nothing Then
                Select Case VarType(DefVal)
                    Case VariantType.String
                        If Len(DefVal) Then
                            ProduceDefaultValue = Chr(34) & DefVal & Chr(34)
                        Else
                            ProduceDefaultValue = Chr(34) & Chr(34)
                        End If
                    Case VariantType.Object
                        ProduceDefaultValue = "Nothing"
                    Case VariantType.Boolean
                        ProduceDefaultValue = DefVal 'True or False
                    Case VariantType.Date
                        If CDate(DefVal).ToOADate <> 0 Then
                            ProduceDefaultValue = "#" & DefVal & "#"
                        End If
                    Case Else
                        If DefVal <> 0 Then
                            ProduceDefaultValue = DefVal
                        Else
                            ProduceDefaultValue = 0
                        End If
                End Select

                Exit Function
            End If



            Dim kind As TypeKinds = ti.TypeKind
            Dim tistore As String = ""
            ' Follows alias types through ResolvedType; the stored GUID ends the loop if the same
            ' alias comes back.
            While kind = TypeKinds.TKIND_ALIAS
                If tistore = ti.GUID Then Exit While
                tistore = ti.GUID
                kind = TypeKinds.TKIND_MAX

                On Error Resume Next
                ti = ti.ResolvedType
                If Err.Number Then
                    kind = ti.TypeKind
                End If
                On Error GoTo 0
            End While


            ' Only enums get a textual default here; any other resolved type returns an empty
            ' string.
            If ti.TypeKind = TypeKinds.TKIND_ENUM Then
                l = DefVal
                For Each m In ti.Members

                    If m.Value = l Then
                        ProduceDefaultValue = (m.Name)
                        Exit For
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Recovers the search type kept in the top byte of search data. For positive data it is
        ''' bits 24 to 31, e.g. &amp;H02000005 gives 2. When the sign bit is set, bits 24 to 30 are
        ''' taken and &amp;H80 is added back, matching BuildSearchData, which stores search types of
        ''' &amp;H80 and above as seven bits plus the sign bit.
        ''' </summary>
        Private Function GetSearchType(ByVal searchdata As Long) As TliSearchTypes
            If (searchdata And &H80000000) Then
                Return ((searchdata And &H7FFFFFFF) \ &H1000000 And &H7F Or &H80)
            Else
                Return (searchdata \ &H1000000 And &HFF)
            End If
        End Function
        ''' <summary>
        ''' The low twelve bits hold the type info index within the library; &amp;H02000005 gives 5.
        ''' </summary>
        Private Function GetTypeInfoNumber(ByVal searchdata As Long) As Integer

            Return (searchdata And &HFFF)

        End Function

        ''' <summary>
        ''' The library number is split across two fields: its low eight bits sit in bits 16 to 23
        ''' and its bits 8 to 10 in bits 13 to 15. E.g. data containing &amp;H50000 and &amp;H2000
        ''' gives 5 Or (1 * &amp;H100) = &amp;H105, the inverse of BuildSearchData.
        ''' </summary>
        Private Function GetLibNum(ByVal searchdata As Long) As Integer
            searchdata = (searchdata And &H7FFFFFFF)   '2^31=> remove highest bit for negative values
            Return (((searchdata \ &H2000 And 7) * &H100) Or (searchdata \ &H10000 And 255))

        End Function
        ''' <summary>
        ''' Bit &amp;H1000 flags hidden members; when it is clear the Boolean default False is
        ''' returned.
        ''' </summary>
        Private Function GetHidden(ByVal searchdata As Long) As Boolean

            If (searchdata And &H1000) <> 0 Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Packs type info number, search type, library number and hidden flag into one Long in the
        ''' layout that GetSearchType, GetTypeInfoNumber, GetLibNum and GetHidden read back. E.g.
        ''' index 5 with search type 2 gives &amp;H02000005; with LibNum &amp;H105 it becomes
        ''' &amp;H02052005.
        ''' </summary>
        Private Function BuildSearchData(ByVal TypeInfoNumber As Integer, ByVal SearchTypes As TliSearchTypes, Optional ByVal LibNum As Integer = 0, Optional ByVal hidden As Boolean = False) As Long

            If (SearchTypes And &H80) <> 0 Then
                BuildSearchData = (TypeInfoNumber And &H1FFF&) Or ((SearchTypes And &H7F) * &H1000000) Or &H80000000
            Else
                BuildSearchData = (TypeInfoNumber And &H1FFF&) Or (SearchTypes * &H1000000)

            End If
            If LibNum <> 0 Then

                BuildSearchData = BuildSearchData Or (LibNum And 255) * &H10000 Or (LibNum And &H700) * &H20&
            End If

            If hidden Then
                BuildSearchData = BuildSearchData Or &H1000
            End If

        End Function

        ''' <summary>
        ''' Queues a referenced type once per generation: the key is interface name and library path
        ''' concatenated, and the entry is the tab-separated triple that GenerateXMLTypelib splits
        ''' into interface, file and output file stem, which callers pass as the GUIDName, possibly
        ''' with an Enum_ prefix.
        ''' </summary>
        Private Sub AddToDo(ByVal intface As String, ByVal typelib As String, ByVal guid As String)
            If Not interfaceChecker.ContainsKey(intface & typelib) Then
                collToDo.Add(intface & vbTab & typelib & vbTab & guid)
                interfaceChecker.Add(intface & typelib, True)
            End If
        End Sub

        ''' <summary>
        ''' Turns text into an identifier-like string: umlauts and sharp s are transliterated, ASCII
        ''' letters, digits and underscore are kept, every other character becomes an underscore, a
        ''' leading digit gets an underscore prefix, and one trailing underscore is removed. E.g.
        ''' "Größe 1" becomes "Groesse_1" and "3d-" becomes "_3d".
        ''' </summary>
        Private Function EscapeText(ByVal text As String) As String
            Dim qp As Integer = 0
            Dim asci As Integer = 0

            EscapeText = ""

            text = Replace(text, "ä", "ae")
            text = Replace(text, "ö", "oe")
            text = Replace(text, "ü", "ue")
            text = Replace(text, "Ä", "Ae")
            text = Replace(text, "Ö", "Oe")
            text = Replace(text, "Ü", "Ue")
            text = Replace(text, "ß", "ss")

            For qp = 0 To text.Length - 1
                asci = Asc(text.Substring(qp, 1))
                If asci > 47 And asci < 58 Then
                    If EscapeText = "" Then EscapeText = "_"
                    EscapeText &= Chr(asci)
                ElseIf asci > 64 And asci < 91 Then
                    EscapeText &= Chr(asci)
                ElseIf asci = 95 Or (asci > 96 And asci < 123) Then
                    EscapeText &= Chr(asci)
                Else
                    EscapeText &= "_"
                End If
            Next

            If EscapeText.EndsWith("_") Then
                EscapeText = EscapeText.Substring(0, EscapeText.Length - 1)
            End If

        End Function

        ''' <summary>
        ''' Writes a constants table for a WMI Values/ValueMap qualifier pair: entry i is named
        ''' valmap(i), which ExportToXML fills from Values, with valmapmap(i), from ValueMap, as its
        ''' value, FuncType 10 and the given var type. valmapmap needs at least as many items as
        ''' valmap. Afterwards any other file in the same folder with identical contents is reused:
        ''' its base name goes out through newkey and the new file is deleted, so identical lists
        ''' share one file.
        ''' </summary>
        Private Sub CreateWMIEnum(ByVal filename As String, ByVal vartype As Long, ByRef valmap() As Object, ByVal valmapmap() As Object, Optional ByRef newkey As String = "")
            Dim keytable As DataTable = Nothing
            Dim dataSet As DataSet = CreateNewDatabase(keytable)
            Dim reader As StreamReader
            Dim body As String
            Dim m As cTypeLibInfo
            Dim oneargument As String = ""
            Dim onedefault As String = ""
            Dim ii As Long = 0

            For ii = 0 To valmap.Length - 1
                oneargument = valmap(ii)
                onedefault = valmapmap(ii)
                m = New cTypeLibInfo
                With m
                    .ArgCount = 0
                    If vartype = 8 Then
                        .Entry = oneargument
                    Else
                        .Entry = oneargument
                    End If
                    .FuncType = 10
                    .isConst = "1"
                    .ReturnVarType = vartype
                    .ReturnDefaultValue = onedefault
                    .Typelib = "wbemdisp.tlb"
                End With
                PackXML(keytable, m)
            Next

            Dim dire As String = IO.Path.GetDirectoryName(filename)
            If Not FileIO.FileSystem.DirectoryExists(dire) Then
                FileIO.FileSystem.CreateDirectory(dire)
            End If

            dataSet.WriteXml(filename)

            reader = FileIO.FileSystem.OpenTextFileReader(filename)
            body = reader.ReadToEnd
            reader.Close()


            ' FindInFiles searches the folder's top level for files containing the whole new text,
            ' case-sensitively because ignoreCase is False; the new file always matches itself and
            ' is skipped by the comparison below.
            Dim results As Object = FileIO.FileSystem.FindInFiles(IO.Path.GetDirectoryName(filename), body, False, FileIO.SearchOption.SearchTopLevelOnly)
            Dim afile As String
            For Each afile In results
                If afile <> filename Then
                    newkey = IO.Path.GetFileNameWithoutExtension(afile)
                    FileIO.FileSystem.DeleteFile(filename)
                    Exit For
                End If
            Next


        End Sub

        ''' <summary>
        ''' Builds one member table for the request, writes it to filename (creating the folder) and
        ''' returns the DataSet, or Nothing when a required interface cannot be added or the WMI
        ''' class cannot be opened. WMI requests are read from the live class; WinNT and LDAP
        ''' requests merge a fixed interface list per class name and add schema attributes; CUSTOM
        ''' requests pass their preset as a whitelist; anything else exports the named interface.
        ''' doublechecker is reset here, so across merged interfaces the first member with a name
        ''' wins.
        ''' </summary>
        Private Function ExportToXML(ByVal filename As String, ByVal tlibinfo As TypeLibInfo, ByVal RequestInfo As cRequestInfo) As DataSet

            Dim dataSet As DataSet = Nothing
            doublechecker = New SortedList

            Dim mytable As DataTable = Nothing
            dataSet = CreateNewDatabase(mytable)
            With tlibinfo
                ' Search defaults and restricted-flag filters are set on the library object
                ' itself, so they also apply to later searches through the same cached object.
                .SearchDefault = CType(2, TliSearchTypes)
                .ResetSearchCriteria(TypeFlags.TYPEFLAG_FRESTRICTED, False, True)
                .SetMemberFilters(FuncFlags.FUNCFLAG_FRESTRICTED, VarFlags.VARFLAG_FRESTRICTED)

                Dim m As cTypeLibInfo
                If RequestInfo.Kind = cRequestInfo.specialKind.WMI Then
                    '# Export WMI Class
                    'FALLBACK ONLY
                    On Error Resume Next
                    ' The moniker addresses the class definition in the given namespace on the
                    ' local machine, with the shared locale; if it cannot be opened, Nothing is
                    ' returned.
                    Dim VBS_Refobj As Object = GetObject("winmgmts:[locale=" & locale & "]!//./" & RequestInfo.WMINamespace & ":" & RequestInfo.WMIClass)
                    If Err.Number Then
                        Return Nothing
                    End If
                    On Error GoTo 0
                    Dim defval As String = ""
                    Dim foundkey As Boolean = False
                    Dim restricted As Boolean = False
                    Dim proptype As Long = 0
                    Dim vals() As Object = Nothing
                    Dim valmap() As Object = Nothing
                    Dim onevar As Object

                    ' Each property becomes a row: the Description qualifier as help, a key
                    ' qualifier of "true" sets isKey, and the read and write qualifiers pick
                    ' FuncType 2 (both), 5 (read only) or 6 (not readable). Because errors are
                    ' resumed, a missing qualifier leaves the preset value in place: empty help,
                    ' False, or 999 for cimtype.
                    For Each onevar In VBS_Refobj.properties_

                        Application.DoEvents()
                        m = New cTypeLibInfo
                        With m
                            .Entry = onevar.name
                            On Error Resume Next
                            .Help = ""
                            .Help = onevar.Qualifiers_("Description").value
                            defval = ""
                            defval = onevar.qualifiers_("key").value
                            If defval.ToLower = "true" Then
                                .isKey = True
                            End If

                            foundkey = False
                            foundkey = onevar.qualifiers_("read").value

                            restricted = False
                            restricted = onevar.qualifiers_("write").value

                            If foundkey Then
                                If restricted Then
                                    .FuncType = 2
                                Else
                                    .FuncType = 5
                                End If
                            Else
                                .FuncType = 6
                            End If

                            proptype = 999
                            proptype = onevar.cimtype
                            vals = Nothing
                            Err.Clear()
                            ' A property with both Values and ValueMap qualifiers gets its own
                            ' constants file next to this one, named after the property, and its
                            ' GUIDName points to that file or to an identical existing one
                            ' reported by CreateWMIEnum.
                            vals = onevar.qualifiers_("Values").value
                            valmap = onevar.qualifiers_("ValueMap").value
                            If Err.Number = 0 Then
                                On Error GoTo 0
                                Dim destination As String
                                destination = IO.Path.Combine(IO.Path.GetDirectoryName(filename), onevar.name & ".xml")
                                Dim newkey As String = ""
                                CreateWMIEnum(destination, proptype, vals, valmap, newkey)
                                .ReturnVarType = proptype
                                If newkey = "" Then
                                    .GUIDName = "Enum_" & onevar.name
                                Else
                                    .GUIDName = "Enum_" & newkey
                                End If
                            Else
                                .ReturnVarType = proptype
                            End If
                            On Error GoTo 0

                            .ArgCount = 0
                            .Typelib = tlibinfo.ContainingFile
                        End With
                        PackXML(mytable, m)
                    Next

                    ' Methods start as subs (FuncType 0) with var type 2 and no arguments;
                    ' privileges are joined with commas into WMIPrivileges.
                    For Each onevar In VBS_Refobj.methods_

                        Application.DoEvents()
                        m = New cTypeLibInfo
                        With m
                            .Entry = onevar.name
                            .ArgCount = 0
                            .FuncType = 0
                            .ReturnVarType = 2
                            On Error Resume Next
                            .Help = ""
                            .Help = onevar.Qualifiers_("Description").value


                            Dim pr As Object = Nothing
                            On Error Resume Next
                            pr = onevar.qualifiers_("privileges")
                            On Error GoTo 0
                            If Not pr Is Nothing Then
                                Dim prs As String = ""
                                For Each onepriv As Object In pr.Value
                                    .WMIPrivileges &= prs & onepriv
                                    prs = ","
                                Next
                            End If
                            On Error GoTo 0

                            .Typelib = tlibinfo.ContainingFile

                            ' Arguments are collected in a SortedList keyed by the ID qualifier,
                            ' so they come out in ID order however inParameters and outParameters
                            ' enumerate them; e.g. IDs 1 and 0 come out as 0, 1. In-parameters are
                            ' ByVal, out-parameters ByRef.
                            Dim argsstored As New SortedList

                            If Not onevar.inParameters Is Nothing Then
                                For Each inparam As Object In onevar.inParameters.properties_
                                    Dim myargument As New cTypeLibArgInfo
                                    myargument.Name = inparam.name
                                    Dim optionalArg As Boolean = False
                                    On Error Resume Next
                                    optionalArg = inparam.Qualifiers_("Optional").value
                                    On Error GoTo 0
                                    myargument.isOptional = optionalArg
                                    myargument.VarType = inparam.CIMType
                                    ' CIM type 13 is stored as var type 9, with the class name
                                    ' taken from the CIMTYPE qualifier text after its first seven
                                    ' characters; array parameters get &H2000 added.
                                    If myargument.VarType = 13 Then
                                        myargument.VarType = 9
                                        On Error Resume Next
                                        myargument.GUIDName = inparam.Qualifiers_("CIMTYPE").value.ToString.Substring(7)
                                        On Error GoTo 0
                                    End If
                                    myargument.isByVal = True


                                    Dim argnumber As Integer = inparam.Qualifiers_("ID").value
                                    If inparam.isArray Then myargument.VarType += &H2000
                                    argsstored.Add(argnumber, myargument)
                                Next
                            End If
                            If Not onevar.outParameters Is Nothing Then
                                For Each inparam As Object In onevar.outParameters.properties_

                                    Err.Clear()

                                    Dim argnumber As Integer
                                    On Error Resume Next
                                    argnumber = inparam.Qualifiers_("ID").value
                                    ' An out-parameter without an ID qualifier is the method's
                                    ' return value: it sets the return var type and FuncType 1,
                                    ' and the method's own Values/ValueMap qualifiers, when
                                    ' present, become a constants file named after the method.
                                    If Err.Number Then
                                        'this is the output return value
                                        .ReturnVarType = inparam.CIMType
                                        .FuncType = 1
                                        Err.Clear()
                                        ' write xml with ValueMap and values
                                        vals = onevar.qualifiers_("Values").value
                                        valmap = onevar.qualifiers_("ValueMap").value
                                        If Err.Number = 0 Then
                                            On Error GoTo 0
                                            Dim newkey As String = ""
                                            Dim destination As String
                                            destination = IO.Path.Combine(IO.Path.GetDirectoryName(filename), onevar.name & ".xml")
                                            CreateWMIEnum(destination, inparam.CIMType, vals, valmap, newkey)
                                            If newkey = "" Then
                                                .GUIDName = "Enum_" & onevar.name
                                            Else
                                                .GUIDName = "Enum_" & newkey
                                            End If
                                        End If
                                        ' write a new file IF filename doesnt exist, if name exists in other location return that
                                    Else
                                        Dim myargument As New cTypeLibArgInfo
                                        myargument.Name = inparam.name
                                        Dim optionalArg As Boolean = False
                                        optionalArg = inparam.Qualifiers_("Optional").value
                                        myargument.isOptional = optionalArg
                                        myargument.VarType = inparam.CIMType
                                        myargument.isByVal = False
                                        If myargument.VarType = 13 Then
                                            myargument.VarType = 9
                                            On Error Resume Next
                                            myargument.GUIDName = inparam.Qualifiers_("CIMTYPE").value.ToString.Substring(7)
                                            On Error GoTo 0
                                        End If
                                        If inparam.isArray Then myargument.VarType += &H2000
                                        argsstored.Add(argnumber, myargument)
                                    End If
                                Next
                            End If
                            On Error GoTo 0

                            ' SortedList keys come back in ascending ID order, which fixes the
                            ' argument order.
                            Dim ky As Integer
                            For Each ky In argsstored.Keys
                                .Arguments.Add(argsstored(ky))
                            Next

                            .ArgCount = .Arguments.Count
                        End With
                        PackXML(mytable, m)
                    Next
                    ' Members of the interface named in the request are appended after the class's
                    ' own properties and methods.
                    If Not AddCommonTypelib(tlibinfo, mytable, RequestInfo.Name) Then
                        Return Nothing
                    End If


                ElseIf RequestInfo.Kind = cRequestInfo.specialKind.WINNT Then

                    '********WINNT*********


                    Select Case RequestInfo.Name.ToLower
                        ' WinNT class names map to fixed interface lists; any interface that
                        ' cannot be added aborts the export with Nothing.
                        Case "namespace"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsOpenDSObject") Then
                                Return Nothing
                            End If
                        Case "container"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If

                        Case "common"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If

                        ' Names put into doublechecker beforehand make AddCommonTypelib skip those
                        ' IADsUser members, so only the remaining ones are written; the extension
                        ' library, the manual entries, the Groups enumerator flag and the WinNT
                        ' schema attributes follow.
                        Case "user"

                            doublechecker.Add("badloginaddress", True)
                            doublechecker.Add("department", True)
                            doublechecker.Add("division", True)
                            doublechecker.Add("emailaddress", True)
                            doublechecker.Add("employeeid", True)
                            doublechecker.Add("faxnumber", True)
                            doublechecker.Add("firstname", True)
                            doublechecker.Add("graceloginsallowed", True)
                            doublechecker.Add("graceloginsremaining", True)
                            doublechecker.Add("homepage", True)
                            doublechecker.Add("languages", True)
                            doublechecker.Add("lastfailedlogin", True)
                            doublechecker.Add("lastname", True)
                            doublechecker.Add("manager", True)
                            doublechecker.Add("maxlogins", True)
                            doublechecker.Add("nameprefix", True)
                            doublechecker.Add("namesuffix", True)
                            doublechecker.Add("officelocations", True)
                            doublechecker.Add("othername", True)
                            doublechecker.Add("passwordlastchanged", True)
                            doublechecker.Add("picture", True)
                            doublechecker.Add("postaladdresses", True)
                            doublechecker.Add("postalcodes", True)
                            doublechecker.Add("requireuniquepassword", True)
                            doublechecker.Add("seealso", True)
                            doublechecker.Add("telephonehome", True)
                            doublechecker.Add("telephonenumber", True)
                            doublechecker.Add("telephonepager", True)
                            doublechecker.Add("telephonemobile", True)
                            doublechecker.Add("title", True)
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsUser") Then
                                Return Nothing
                            End If

                            Dim soft As RegistryKey
                            ' The extension class's library path comes from its InprocServer32
                            ' default value; its ADsTSUserEx members get a fixed help text, and a
                            ' failure there does not stop the export.
                            Dim kpath As String = "CLSID\{E2E9CAE6-1E7B-4B8E-BABD-E9BF6292AC29}\InprocServer32"
                            soft = Registry.ClassesRoot.OpenSubKey(kpath, False)
                            Dim handling_file As String = ""
                            If Not soft Is Nothing Then
                                handling_file = soft.GetValue("").ToString
                                If handling_file <> "" Then
                                    AddCommonTypelibFromFile(handling_file, mytable, "ADsTSUserEx", "Extension requires tsuserex.dll to be installed on machine")
                                End If
                                soft.Close()
                            End If
                            AddManual(mytable, "HomeDirDrive", VarTypes.vtString, "", InvokeKindEnum.type_prop_rw, tlibinfo.ContainingFile)
                            AddManual(mytable, "ObjectSID", VarTypes.vtObject, "", InvokeKindEnum.type_prop_ro, tlibinfo.ContainingFile)
                            AddManual(mytable, "Parameters", VarTypes.vtString, "", InvokeKindEnum.type_prop_rw, tlibinfo.ContainingFile)
                            AddManual(mytable, "PasswordAge", VarTypes.vtDate, "", InvokeKindEnum.type_prop_r, tlibinfo.ContainingFile)
                            AddManual(mytable, "PasswordExpired", VarTypes.vtDate, "", InvokeKindEnum.type_prop_r, tlibinfo.ContainingFile)
                            AddManual(mytable, "PrimaryGroupID", VarTypes.vtInteger, "", InvokeKindEnum.type_prop_r, tlibinfo.ContainingFile)
                            AddManual(mytable, "UserFlags", VarTypes.vtObject, "Enum_ADS_USER_FLAG", InvokeKindEnum.type_prop_rw, tlibinfo.ContainingFile)
                            ' Marks the Groups row already added as an enumerator; nothing changes
                            ' unless exactly one such row exists.
                            AddEnumerator(mytable, "Groups")


                            AddSchemaProps(mytable, "User", EnumProvider.WINNT)

                        Case "computer"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsComputer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsComputerOperations") Then
                                Return Nothing
                            End If
                        Case "domain"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsDomain") Then
                                Return Nothing
                            End If
                        Case "service"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsService") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsServiceOperations") Then
                                Return Nothing
                            End If
                        Case "group"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsGroup") Then
                                Return Nothing
                            End If
                            AddEnumerator(mytable, "Members")
                        Case "printqueue"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintQueue") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintQueueOperations") Then
                                Return Nothing
                            End If
                        Case "printjob"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintJob") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintJobOperations") Then
                                Return Nothing
                            End If
                        Case "fileservice"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsFileService") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsFileServiceOperations") Then
                                Return Nothing
                            End If
                        Case "class"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsClass") Then
                                Return Nothing
                            End If
                        Case "property"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsProperty") Then
                                Return Nothing
                            End If
                        Case "schema"

                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                        Case "syntax"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsSyntax") Then
                                Return Nothing
                            End If
                        Case "fileshare"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsFileShare") Then
                                Return Nothing
                            End If
                        Case "groupcollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsMembers") Then
                                Return Nothing
                            End If
                        Case "printjobcollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsCollection") Then
                                Return Nothing
                            End If
                        Case "usergroupcollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsMembers") Then
                                Return Nothing
                            End If
                        Case "session"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsSession") Then
                                Return Nothing
                            End If
                        Case "sessioncollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsMembers") Then
                                Return Nothing
                            End If
                        Case "resource"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsResource") Then
                                Return Nothing
                            End If
                        Case "resourcecollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsCollection") Then
                                Return Nothing
                            End If
                        Case "namespaces"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsNamespaces") Then
                                Return Nothing
                            End If
                        ' Unlisted WinNT names are treated as interface names themselves.
                        Case Else
                            If Not AddCommonTypelib(tlibinfo, mytable, RequestInfo.Name) Then
                                Return Nothing
                            End If

                    End Select
                ElseIf RequestInfo.Kind = cRequestInfo.specialKind.LDAP Then
                    ' LDAP class names map to interface lists plus attributes from the domain
                    ' schema for that class; unlisted names add no interface here but still reach
                    ' the extension lookup below.
                    Select Case RequestInfo.Name.ToLower
                        Case "common"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                        Case "container"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, "Container", EnumProvider.LDAP)

                        Case "namespace"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsOpenDSObject") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, "Namespace", EnumProvider.LDAP)
                        Case "user"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsUser") Then

                                Return Nothing
                            End If
                            Dim soft As RegistryKey
                            Dim kpath As String = "CLSID\{E2E9CAE6-1E7B-4B8E-BABD-E9BF6292AC29}\InprocServer32"
                            soft = Registry.ClassesRoot.OpenSubKey(kpath, False)
                            Dim handling_file As String = ""
                            If Not soft Is Nothing Then
                                handling_file = soft.GetValue("").ToString
                                If handling_file <> "" Then
                                    AddCommonTypelibFromFile(handling_file, mytable, "ADsTSUserEx", "Extension requires tsuserex.dll to be installed on machine")
                                End If
                                soft.Close()
                            End If
                            AddSchemaProps(mytable, "User", EnumProvider.LDAP)

                        Case "computer"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsComputer") Then
                                Return Nothing
                            End If

                            AddSchemaProps(mytable, "Computer", EnumProvider.LDAP)
                        Case "class"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsClass") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, "Class", EnumProvider.LDAP)
                        Case "group"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsGroup") Then
                                Return Nothing
                            End If

                            AddSchemaProps(mytable, "Group", EnumProvider.LDAP)
                        Case "groupcollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsMembers") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, "GroupCollection", EnumProvider.LDAP)
                        Case "locality"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsLocality") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, "Locality", EnumProvider.LDAP)
                        Case "organization"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsO") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)
                        Case "organizationalunit"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsOU") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)
                        Case "printqueue"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintQueue") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPrintQueueOperations") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)
                        Case "property"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsProperty") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)

                        Case "rootdse"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsPropertyList") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)

                        Case "schema"

                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsContainer") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)
                        Case "syntax"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADs") Then
                                Return Nothing
                            End If
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsSyntax") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)
                        Case "usercollection"
                            If Not AddCommonTypelib(tlibinfo, mytable, "IADsMembers") Then
                                Return Nothing
                            End If
                            AddSchemaProps(mytable, RequestInfo.Name, EnumProvider.LDAP)

                    End Select

                    ' Registered LDAP extensions for the class: each subkey is a CLSID whose
                    ' library file, found without the double check, is loaded, and every interface
                    ' in its Interfaces multi-string value is merged. A library that fails to load
                    ' is skipped, but an interface that fails to merge aborts with Nothing.
                    Dim keyname As String = "SOFTWARE\Microsoft\ADs\Providers\LDAP\Extensions\" & RequestInfo.Name.ToLower
                    Dim providerkey As RegistryKey = Registry.LocalMachine.OpenSubKey(keyname, False)
                    Dim i As Integer
                    If Not providerkey Is Nothing Then
                        Dim myarray As String() = providerkey.GetSubKeyNames()
                        For i = 0 To myarray.Length - 1
                            Dim clsid As String = myarray(i)
                            Dim filename1 As String = GetTypelibFromCLSID(clsid, False)
                            Dim tlbinfo As TypeLibInfoClass
                            Dim tlbapp As TLIApplication = New TLIApplicationClass()
                            On Error Resume Next
                            tlbinfo = tlbapp.TypeLibInfoFromFile(filename1)
                            If Err.Number = 0 Then
                                Dim ki As String = keyname & "\" & clsid
                                Dim subkey As RegistryKey = Registry.LocalMachine.OpenSubKey(ki, False)
                                If Not subkey Is Nothing Then
                                    Dim ifaces As String() = subkey.GetValue("Interfaces")
                                    For Each ifac As String In ifaces
                                        If Not AddCommonTypelib(tlbinfo, mytable, ifac) Then
                                            subkey.Close()
                                            providerkey.Close()
                                            Return Nothing
                                        End If
                                    Next
                                    subkey.Close()
                                End If
                            End If
                            On Error GoTo 0
                        Next
                        providerkey.Close()
                        ' Schema attributes are added again under the lowercased class name; names
                        ' already present are skipped by AddManual's doublechecker test.
                        AddSchemaProps(mytable, RequestInfo.Name.ToLower, EnumProvider.LDAP)
                    End If


                ElseIf RequestInfo.Kind = cRequestInfo.specialKind.CUSTOM Then
                    ' CUSTOM requests pass the preset, e.g. "Buttons", so AddCommonTypelib keeps
                    ' only the whitelisted members.
                    If Not AddCommonTypelib(tlibinfo, mytable, RequestInfo.Name, "", RequestInfo.preSet) Then
                        Return Nothing
                    End If

                Else
                    If Not AddCommonTypelib(tlibinfo, mytable, RequestInfo.Name) Then
                        Return Nothing
                    End If
                End If

            End With

            ' The table is written even when empty; the folder is created on demand.
            Dim filepath As String
            filepath = IO.Path.GetDirectoryName(filename)
            If Not FileIO.FileSystem.DirectoryExists(filepath) Then
                FileIO.FileSystem.CreateDirectory(filepath)
            End If
            dataSet.WriteXml(filename)
            Return dataSet

        End Function
        ''' <summary>
        ''' Loads a library from a file with its own TLI object and merges one interface from it; a
        ''' load failure returns False.
        ''' </summary>
        Private Function AddCommonTypelibFromFile(ByVal path As String, ByRef keytable As DataTable, ByVal ifacename As String, Optional ByVal helptext As String = "") As Boolean
            Dim ti As TLIApplication = New TLIApplicationClass()
            On Error Resume Next
            Dim mytlbinfo As TypeLibInfo = ti.TypeLibInfoFromFile(path)
            If Err.Number Then
                Return False
            End If
            On Error GoTo 0
            Return AddCommonTypelib(mytlbinfo, keytable, ifacename, helptext)
        End Function

        ''' <summary>
        ''' Appends the members of one interface to the table. ifacename may be a braced GUID, first
        ''' resolved to the name of the interface carrying it; an unresolved GUID returns False.
        ''' Member names already in doublechecker are skipped, the others are added through
        ''' PrototypeMember with "Origin: &lt;interface&gt;" appended to the help, after helptext
        ''' replaces it if given. Returns True when no error number is left set at the end.
        ''' </summary>
        Private Function AddCommonTypelib(ByRef tlibinfo As TypeLibInfo, ByRef keytable As DataTable, ByVal ifacename As String, Optional ByVal helptext As String = "", Optional ByVal preset As String = "") As Boolean
            Dim searchtype As Long = 255

            If ifacename.StartsWith("{") Then
                For Each iface As InterfaceInfo In tlibinfo.Interfaces
                    If iface.GUID.ToLower = ifacename.ToLower Then
                        ifacename = iface.Name
                        Exit For
                    End If
                Next
            End If
            If ifacename.StartsWith("{") Then
                Return False

            End If

            Dim retval As Boolean = False
            On Error Resume Next
            ' Search type 255 is passed to MakeSearchData; if the interface name is not found, the
            ' resulting error returns False before anything is added.
            Dim searchdata As Long = tlibinfo.MakeSearchData(ifacename, searchtype)
            If Err.Number Then Return retval
            Dim sr As SearchResults = tlibinfo.GetMembers(searchdata, True)

            Dim enumeratorindex As New SortedList
            Dim haswhitelist As Boolean = True
            Dim whitelist As SortedList = Nothing

            ' Only "buttons" and "clickresult" have whitelists of four lowercase names each, and
            ' members kept by a whitelist are forced to FuncType type_prop_rw; an empty preset
            ' disables filtering.
            Select Case preset.ToLower
                Case ""
                    haswhitelist = False
                Case "buttons"
                    whitelist = New SortedList
                    whitelist.Add("vbok", True)
                    whitelist.Add("vbyesno", True)
                    whitelist.Add("vbyesnocancel", True)
                    whitelist.Add("vbabortretry", True)
                Case "clickresult"
                    whitelist = New SortedList
                    whitelist.Add("vbyes", True)
                    whitelist.Add("vbno", True)
                    whitelist.Add("vbok", True)
                    whitelist.Add("vbcancel", True)

            End Select
            Dim onewhitelist As Boolean = True
            Dim si As SearchItem, cti As cTypeLibInfo
            For Each si In sr
                Application.DoEvents()
                ' Names are marked as seen before the whitelist test, so a name dropped by the
                ' whitelist is also blocked for later interfaces in the same export.
                If doublechecker.ContainsKey(si.Name.ToLower) Then
                    Continue For
                End If
                doublechecker.Add(si.Name.ToLower, True)
                If haswhitelist Then
                    onewhitelist = whitelist.ContainsKey(si.Name.ToLower)
                Else
                    onewhitelist = True
                End If
                If onewhitelist Then
                    cti = PrototypeMember(tlibinfo, searchdata, si.InvokeKinds, -1, si.Name, "(", 0, "", enumeratorindex)
                    If helptext <> "" Then
                        cti.Help = helptext
                    End If

                    If cti.Help = "" Then
                        cti.Help = "Origin: " & ifacename
                    Else
                        cti.Help &= vbCrLf & "Origin: " & ifacename
                    End If

                    If haswhitelist Then cti.FuncType = InvokeKindEnum.type_prop_rw
                    PackXML(keytable, cti)
                End If
            Next

            enumeratorindex = Nothing
            retval = (Err.Number = 0)
            Return retval

        End Function

        ''' <summary>
        ''' Returns a map from lowercased member name to "&lt;library
        ''' file&gt;&lt;TAB&gt;&lt;GUIDName&gt;" for one interface; subs and functions are included
        ''' only when named Item, all other members are included, and the first member with a name
        ''' wins. Returns Nothing if the interface cannot be found. Building the rows through
        ''' PrototypeMember also queues referenced types in collToDo.
        ''' </summary>
        Public Function EnumProperties(ByRef tlibinfo As TypeLibInfo, ByVal ifacename As String) As SortedList
            Dim searchtype As Long = 255

            On Error Resume Next
            Dim searchdata As Long = tlibinfo.MakeSearchData(ifacename, searchtype)
            If Err.Number Then Return Nothing
            Dim sr As SearchResults = tlibinfo.GetMembers(searchdata, True)
            Dim sl As New SortedList
            Dim si As SearchItem, cti As cTypeLibInfo
            For Each si In sr
                Application.DoEvents()
                cti = PrototypeMember(tlibinfo, searchdata, si.InvokeKinds, -1, si.Name)
                Select Case cti.FuncType

                    Case InvokeKindEnum.type_function, InvokeKindEnum.type_sub
                        If cti.Entry.ToLower = "item" Then
                            If Not sl.ContainsKey(cti.Entry.ToLower) Then
                                sl.Add(cti.Entry.ToLower, cti.Typelib & vbTab & cti.GUIDName)
                            End If
                        End If
                    Case Else
                        If Not sl.ContainsKey(cti.Entry.ToLower) Then
                            sl.Add(cti.Entry.ToLower, cti.Typelib & vbTab & cti.GUIDName)
                        End If
                End Select
            Next
            Return sl
        End Function

        ''' <summary>
        ''' Adds a bare row with only Entry and Syntax set; the table must have both columns, as
        ''' CreateNewDatabase's Typelib table does.
        ''' </summary>
        Private Sub AddKey(ByRef table As DataTable, ByVal name As String, ByVal syntax As String)
            Dim myDataRow As DataRow
            myDataRow = table.NewRow
            myDataRow("Entry") = name
            myDataRow("Syntax") = syntax
            table.Rows.Add(myDataRow)
        End Sub

        ''' <summary>
        ''' Braced text of a new random GUID in Guid.ToString's default hyphenated form.
        ''' </summary>
        Private Function getGUID() As String
            Return "{" & Guid.NewGuid.ToString & "}"
        End Function

        ''' <summary>
        ''' Adds one row for a member: every public property of cTypeLibInfo goes into the column of
        ''' the same name, which must exist (CreateNewDatabase creates one per property), and the
        ''' Arguments column is then overwritten with the arguments flattened to text.
        ''' </summary>
        Public Sub PackXML(ByRef keytable As DataTable, ByRef memberinfo As cTypeLibInfo)

            Dim argoneliner As String = Nothing
            Dim betweener As String = ""


            Dim argmember As cTypeLibArgInfo
            Dim tmpproperty As Reflection.PropertyInfo
            Dim properties_ As Reflection.PropertyInfo()
            properties_ = GetType(cTypeLibInfo).GetProperties

            ' Arguments are flattened as property values joined by "|" per argument and arguments
            ' joined by "#", in the order GetProperties returns cTypeLibArgInfo's properties,
            ' which any reader of the text must match; "|" inside a value is removed. E.g. two
            ' arguments whose properties read a,8 and b,3 give "a|8#b|3". No arguments leave the
            ' text Nothing.
            For Each argmember In memberinfo.Arguments
                argoneliner &= betweener
                properties_ = GetType(cTypeLibArgInfo).GetProperties
                Dim spanner As String = ""
                For Each tmpproperty In properties_
                    argoneliner &= spanner & Replace(tmpproperty.GetValue(argmember, Nothing), "|", "")
                    spanner = "|"
                Next
                betweener = "#"
            Next


            Dim myDataRow As DataRow = keytable.NewRow

            properties_ = GetType(cTypeLibInfo).GetProperties
            For Each tmpproperty In properties_
                myDataRow(tmpproperty.Name) = tmpproperty.GetValue(memberinfo, Nothing)
            Next
            myDataRow("Arguments") = argoneliner

            keytable.Rows.Add(myDataRow)

        End Sub

        ''' <summary>
        ''' Returns a display label for a var type and, through sample, an example literal for the
        ''' common scalar types, leaving sample unchanged for others. Bit &amp;H2000 marks an array:
        ''' it is stripped before matching and adds "()" plus an HTML note in red, e.g. &amp;H2008
        ''' gives "String() ..." with sample "Hello World" in quotes. Values not listed give
        ''' "Unknown".
        ''' </summary>
        Public Function GetVarType(ByVal index As Long, Optional ByRef sample As String = "") As String
            Dim arr As String = ""
            If (index And &H2000) = &H2000 Then
                arr = "() <span style=""color:red"">(Return value is an Array!)</span>"
            End If
            Select Case index And Not &H2000
                Case TliVarType.VT_EMPTY
                    sample = "vbEmpty"
                    Return "Empty" & arr
                Case TliVarType.VT_NULL
                    sample = "vbNull"
                    Return "Null" & arr
                Case TliVarType.VT_I2
                    sample = "123"
                    Return "Integer (SINT16)" & arr
                Case TliVarType.VT_I4
                    sample = "12345"
                    Return "Long (SINT32)" & arr
                Case TliVarType.VT_R4
                    sample = "12"
                    Return "Single (REAL32)" & arr
                Case TliVarType.VT_R8
                    sample = "12.34"
                    Return "Double (REAL64)" & arr
                Case TliVarType.VT_CY
                    sample = "12.88"
                    Return "Currency" & arr
                Case TliVarType.VT_DATE
                    sample = Microsoft.VisualBasic.ControlChars.Quote & Today() & Microsoft.VisualBasic.ControlChars.Quote
                    Return "Date" & arr
                Case TliVarType.VT_BSTR
                    sample = Microsoft.VisualBasic.ControlChars.Quote & "Hello World" & Microsoft.VisualBasic.ControlChars.Quote
                    Return "String" & arr
                Case TliVarType.VT_DISPATCH
                    Return "Object" & arr
                Case TliVarType.VT_ERROR
                    Return "Error" & arr
                Case TliVarType.VT_BOOL
                    sample = "vbTrue"
                    Return "Boolean" & arr
                Case TliVarType.VT_VARIANT
                    sample = "anything"
                    Return "Variant" & arr
                Case TliVarType.VT_UNKNOWN
                    Return "DataAccessObject (CIMTYPE)" & arr
                Case TliVarType.VT_DECIMAL
                    Return "Decimal" & arr
                Case TliVarType.VT_I1
                    Return "Byte (SINT8)" & arr
                Case TliVarType.VT_UI1
                    Return "Byte (USINT8)" & arr
                Case TliVarType.VT_UI2
                    Return "Integer (USINT16)" & arr
                Case TliVarType.VT_UI4
                    Return "Long (USINT32)" & arr
                Case TliVarType.VT_I8
                    Return "64-Bit Integer (SINT64)" & arr
                Case TliVarType.VT_UI8
                    Return "64-Bit Integer (USINT64)" & arr
                Case TliVarType.VT_INT
                    Return "Integer (INT)" & arr
                Case TliVarType.VT_UINT
                    Return "Integer (UINT)" & arr
                Case TliVarType.VT_VOID
                    Return "VOID" & arr
                Case TliVarType.VT_HRESULT
                    Return "HRESULT" & arr
                Case TliVarType.VT_PTR
                    Return "Pointer (PTR)" & arr
                Case TliVarType.VT_SAFEARRAY
                    Return "SafeArray" & arr
                Case TliVarType.VT_CARRAY
                    Return "CArray" & arr
                Case TliVarType.VT_USERDEFINED
                    Return "Userdefined" & arr
                Case TliVarType.VT_LPSTR
                    Return "String (LPSTR)" & arr
                Case TliVarType.VT_LPWSTR
                    Return "String (LPWSTR)" & arr
                Case TliVarType.VT_RECORD
                    Return "Record" & arr
                Case TliVarType.VT_FILETIME
                    Return "FileTime" & arr

                Case TliVarType.VT_BLOB
                    Return "Binärdaten (BLOB)" & arr
                Case 66
                    Return "Stream" & arr
                Case 67
                    Return "Storage" & arr
                Case 68
                    Return "Streamed Object" & arr
                Case 69
                    Return "Stored Object" & arr
                Case 70
                    Return "BLOB Object" & arr
                Case 71
                    Return "CF" & arr
                Case 72
                    Return "CLSID" & arr
                Case 73
                    Return "Versioned Stream" & arr

                Case &H65  '101
                    Return "WMI DateTime-String" & arr

                Case 103
                    Return "Unicode (CHAR16)" & arr
                Case Else
                    Return "Unknown" & arr
            End Select
        End Function

        ''' <summary>
        ''' Converts a TLI parameter list into cTypeLibArgInfo objects in order. An argument is
        ''' optional when it has a default or the Optional flag, and every optional argument is
        ''' marked as a ParamArray when OptionalCount is -1. User-defined types are resolved through
        ''' aliases, named (enums with an Enum_ prefix), queued through AddToDo, and their library
        ''' file is written back through the ByRef typelib. An empty list returns an empty
        ''' Collection.
        ''' </summary>
        Public Function GetArgs(ByRef parinfo As Parameters, ByRef typelib As String) As Collection
            Dim pif As ParameterInfo
            Dim isByRef As Boolean
            Dim nDefVal As Boolean
            Dim bOptional As Boolean
            Dim hasparamarray As Boolean
            Dim argum As cTypeLibArgInfo
            Dim retval As New Collection

            hasparamarray = False
            nDefVal = False
            bOptional = False

            If parinfo.Count = 0 Then
                Return retval
            End If
            hasparamarray = (parinfo.OptionalCount = -1)

            Dim ti As TypeInfo, tibase As TypeInfo
            Dim tki As TypeKinds
            Dim varnum As Integer
            Dim vti As VarTypeInfo

            For Each pif In parinfo

                argum = New cTypeLibArgInfo

                nDefVal = pif.Default
                bOptional = nDefVal Or pif.Optional

                If bOptional Then
                    argum.isOptional = True
                    If hasparamarray Then
                        argum.isParamArray = True
                    Else
                        argum.isParamArray = False
                    End If
                Else
                    argum.isOptional = False
                End If

                vti = pif.VarTypeInfo
                tibase = Nothing
                ti = Nothing
                tki = TypeKinds.TKIND_MAX
                varnum = vti.VarType

                ' Var type 0, or only bits inside &H3000, means the parameter type is described by
                ' TypeInfo; aliases are followed until a non-alias kind appears, and an error
                ' leaves the kind at TKIND_MAX so the loop ends.
                If (varnum And Not &H3000) = 0 Then
                    On Error Resume Next
                    tibase = vti.TypeInfo
                    If tibase IsNot Nothing Then
                        ti = tibase
                        tki = ti.TypeKind
                        While tki = TypeKinds.TKIND_ALIAS
                            tki = TypeKinds.TKIND_MAX
                            ti = ti.ResolvedType
                            If Err.Number Then
                                Err.Clear()
                            Else
                                tki = ti.TypeKind
                            End If
                        End While
                    End If

                    ' ByVal rules: interface, dispatch and coclass parameters are ByVal at pointer
                    ' level 1, records are always ByRef, other kinds are ByVal only at pointer
                    ' level 0; the local isByRef holds the ByVal answer.
                    Select Case tki
                        Case TypeKinds.TKIND_INTERFACE, TypeKinds.TKIND_DISPATCH, TypeKinds.TKIND_COCLASS
                            isByRef = vti.PointerLevel = 1
                        Case TypeKinds.TKIND_RECORD
                            isByRef = False
                        Case Else
                            isByRef = vti.PointerLevel = 0
                    End Select

                    If isByRef Then argum.isByVal = True Else argum.isByVal = False
                    argum.Name = pif.Name
                    argum.VarType = varnum

                    ' GUIDName keeps the unresolved type name from tibase, while the enum test
                    ' below uses the alias-resolved kind in tki.
                    If tibase IsNot Nothing Then
                        Err.Clear()

                        argum.GUIDName = tibase.Name
                        If vti.IsExternalType Then
                            AddToDo(tibase.Name, vti.TypeLibInfoExternal.ContainingFile, argum.GUIDName)
                            On Error GoTo 0
                            typelib = vti.TypeLibInfoExternal.ContainingFile
                        Else
                            AddToDo(tibase.Name, vti.TypeInfo.Parent.ContainingFile, argum.GUIDName)
                            On Error GoTo 0
                            typelib = vti.TypeInfo.Parent.ContainingFile
                        End If

                        If tki = TypeKinds.TKIND_ENUM Then

                            argum.GUIDName = "Enum_" & argum.GUIDName
                            On Error Resume Next
                            ' Members is 1-based, so Members(1) is the first enum member, and its
                            ' var type stands for the whole enum.
                            If ti.Members.Count > 0 Then
                                argum.VarType = ti.Members(1).ReturnType.VarType
                            End If
                            On Error GoTo 0

                        End If

                    End If
                    On Error GoTo 0
                Else
                    ' Plain types: any pointer level means ByRef; dispatch types, alone or as
                    ' arrays, are named by TypeName of the typed variant.
                    If vti.PointerLevel <> 0 Then argum.isByVal = False Else argum.isByVal = True
                    argum.Name = pif.Name
                    argum.VarType = varnum
                    If (varnum And Not TliVarType.VT_ARRAY) = TliVarType.VT_DISPATCH Then
                        argum.GUIDName = TypeName(vti.TypedVariant)
                    End If
                End If

                ' ti is Nothing for plain types, so ProduceDefaultValue formats by value; for
                ' user-defined types it receives the resolved type and can return an enum member
                ' name.
                If bOptional Then
                    If nDefVal Then
                        argum.DefaultValue = ProduceDefaultValue(pif.DefaultValue, ti)
                    End If
                End If

                retval.Add(argum)
            Next
            Return retval
        End Function

        ''' <summary>
        ''' Classifies a return type into name, var type and library for CheckEnumerator, with the
        ''' same split as PrototypeMember: user-defined types give their name, containing library
        ''' and VT_DISPATCH, or "?" and -1 when TypeInfo fails. For plain types VOID and VARIANT
        ''' become VT_VARIANT, HRESULT becomes VT_I2, dispatch types and values with bits in
        ''' &amp;H3000 become VT_DISPATCH named "__COMObject", and the listed scalars keep their var
        ''' type.
        ''' </summary>
        Public Function GetReturnValue(ByRef rv As VarTypeInfo) As cItemRVInfo
            Dim retval As New cItemRVInfo
            Dim varnum As Long = rv.VarType

            If varnum = 0 Or (varnum And Not &H3000) = 0 Then

                On Error Resume Next
                If rv.TypeInfo IsNot Nothing Then
                    If Err.Number Then
                        retval.name = "?"
                        retval.VarType = -1
                    Else
                        Err.Clear()
                        retval.name = rv.TypeInfo.Name
                        If rv.IsExternalType Then
                            retval.TypeLib = rv.TypeLibInfoExternal.ContainingFile
                            retval.VarType = TliVarType.VT_DISPATCH
                        Else
                            retval.TypeLib = rv.TypeInfo.Parent.ContainingFile
                            retval.VarType = TliVarType.VT_DISPATCH
                        End If
                    End If
                End If

            Else
                Select Case varnum
                    Case TliVarType.VT_VARIANT, TliVarType.VT_VOID
                        retval.VarType = TliVarType.VT_VARIANT

                    Case TliVarType.VT_HRESULT
                        retval.VarType = TliVarType.VT_I2

                    Case Else

                        retval.name = TypeName(rv.TypedVariant)

                        If (varnum And &H3000) <> 0 Then
                            retval.VarType = TliVarType.VT_DISPATCH
                            retval.name = "__COMObject"
                        Else
                            Select Case varnum And Not TliVarType.VT_ARRAY
                                Case TliVarType.VT_EMPTY
                                    retval.name = "Empty"
                                    retval.VarType = TliVarType.VT_EMPTY
                                Case TliVarType.VT_NULL
                                    retval.name = "Null"
                                    retval.VarType = TliVarType.VT_NULL
                                Case TliVarType.VT_I2, TliVarType.VT_I4, TliVarType.VT_R4, TliVarType.VT_R8, TliVarType.VT_CY, TliVarType.VT_DATE, TliVarType.VT_BSTR, TliVarType.VT_ERROR, TliVarType.VT_BOOL, TliVarType.VT_VARIANT, TliVarType.VT_UNKNOWN, TliVarType.VT_UI1
                                    retval.VarType = varnum
                                Case TliVarType.VT_DISPATCH, TliVarType.VT_DISPATCH Or TliVarType.VT_ARRAY
                                    retval.name = "__COMObject"
                                    retval.VarType = TliVarType.VT_DISPATCH
                            End Select
                        End If

                End Select
            End If

            Return retval

        End Function

        ''' <summary>
        ''' Adds a hand-made property or variable row unless its lowercased name is already in
        ''' doublechecker, which it records first. isArray adds &amp;H2000 to the return type, and
        ''' help replaces the default help only when non-empty.
        ''' </summary>
        Private Sub AddManual(ByRef keytable As DataTable, ByVal name As String, ByVal returntype As VarTypes, ByVal returnname As String, ByVal functype As InvokeKindEnum, ByVal typelib As String, Optional ByVal help As String = "", Optional ByVal isArray As Boolean = False)
            Dim cti As New cTypeLibInfo
            If Not doublechecker.ContainsKey(name.ToLower) Then
                doublechecker.Add(name.ToLower, True)
                With cti
                    .ArgCount = 0
                    .Arguments = New Collection
                    .Entry = name
                    .FuncType = functype
                    .GUIDName = returnname
                    If isArray Then
                        .ReturnVarType = returntype + &H2000
                    Else
                        .ReturnVarType = returntype
                    End If
                    .Typelib = typelib
                    If help <> "" Then
                        .Help = help
                    End If
                End With
                PackXML(keytable, cti)
            End If
        End Sub


        ''' <summary>
        ''' Adds a row for each mandatory and optional attribute of a directory schema class, typed
        ''' by its syntax's OLEAutoDataType, with the syntax name as GUIDName, read-write, and the
        ''' array bit for multi-valued attributes. WINNT binds to the local WinNT schema; LDAP uses
        ''' ad_mode, ad_domain and ad_dc when the computer name equals the user's domain name,
        ''' otherwise the user's domain schema. A schema or class that cannot be reached leaves the
        ''' table unchanged; a failing attribute is skipped.
        ''' </summary>
        Private Sub AddSchemaProps(ByRef keytable As DataTable, ByVal className As String, ByVal provider As EnumProvider)
            Dim Prop, syntax As Object
            Dim propname As String
            Dim schema As Object
            Dim adsobj As Object = Nothing
            On Error Resume Next
            Select Case provider
                Case EnumProvider.WINNT
                    adsobj = GetObject("WinNT://./Schema")
                Case EnumProvider.LDAP

                    On Error Resume Next
                    If SystemInformation.ComputerName.ToLower = SystemInformation.UserDomainName.ToLower Then
                        If ad_mode = -1 Then
                            If ad_mode = -1 Then Exit Sub
                        End If
                        ' ad_mode 1 or 2 binds to the schema through ad_domain and any other value
                        ' through ad_dc, both via GetObjectAD.
                        If ad_mode = 1 Or ad_mode = 2 Then
                            adsobj = GetObjectAD("LDAP://" & ad_domain & "/Schema", "LDAP:")
                        Else
                            adsobj = GetObjectAD("LDAP://" & ad_dc & "/Schema", "LDAP:")
                        End If
                    Else
                        adsobj = GetObject("LDAP://" & SystemInformation.UserDomainName & "/Schema")
                    End If
                    If Err.Number Then Exit Sub
                    On Error GoTo 0

            End Select

            On Error Resume Next
            schema = adsobj.GetObject("class", className)
            If Err.Number Then Exit Sub
            propname = ""
            On Error Resume Next
            For Each Prop In schema.MandatoryProperties
                propname = Prop
                Err.Clear()
                ' Each attribute name is replaced by its schema property object and then its
                ' syntax object; Err is cleared per attribute, so one failure only skips that
                ' attribute.
                Prop = adsobj.getObject("property", propname) 'SCHEMA!
                syntax = adsobj.getObject("syntax", Prop.syntax.ToString)
                If Err.Number = 0 Then
                    AddManual(keytable, propname, syntax.OLEAutoDataType, Prop.syntax, InvokeKindEnum.type_prop_rw, "activeds.tlb", "Schema Attribute", Prop.MultiValued)
                End If
            Next

            For Each Prop In schema.OptionalProperties
                propname = Prop
                Err.Clear()
                Prop = adsobj.getObject("property", propname) 'SCHEMA!
                syntax = adsobj.getObject("syntax", Prop.syntax.ToString)
                If Err.Number = 0 Then
                    AddManual(keytable, propname, syntax.OLEAutoDataType, Prop.syntax, InvokeKindEnum.type_prop_rw, "activeds.tlb", "Schema Attribute", Prop.MultiValued)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Sets isEnumerator to "1" on the row whose Entry equals name; no change when zero or
        ''' several rows match. The name sits inside single quotes of a Select filter, so it must
        ''' not contain one.
        ''' </summary>
        Private Sub AddEnumerator(ByRef keytable As DataTable, ByVal name As String)
            Dim v As DataRow() = keytable.Select("Entry='" & name & "'")
            If v.Length <> 1 Then
                Exit Sub
            End If
            v(0).Item("isEnumerator") = "1"
        End Sub


        ''' <summary>
        ''' Creates the DataSet shape every member table uses: one table named Typelib with a Syntax
        ''' column and a String column per public property of cTypeLibInfo, which PackXML fills by
        ''' property name. The table is also handed back through the optional ByRef keytable.
        ''' </summary>
        Public Function CreateNewDatabase(Optional ByRef keytable As DataTable = Nothing) As DataSet


            Dim dataSet As New DataSet
            keytable = New DataTable("Typelib")

            Dim prop As System.Reflection.PropertyInfo
            Dim properties_ As System.Reflection.PropertyInfo()

            'Add Syntax
            Dim tmpcolumn As New DataColumn("Syntax")
            tmpcolumn.DataType = System.Type.GetType("System.String")
            keytable.Columns.Add(tmpcolumn)

            properties_ = GetType(cTypeLibInfo).GetProperties

            Dim tmpDataColumn As DataColumn
            For Each prop In properties_
                tmpDataColumn = New DataColumn(prop.Name, System.Type.GetType("System.String"))
                keytable.Columns.Add(tmpDataColumn)
            Next

            dataSet.Tables.Add(keytable)
            Return dataSet

        End Function
        ''' <summary>
        ''' Same pattern for cPID: a table named PID with one String column per public property.
        ''' </summary>
        Public Function CreateNewDatabasePID(Optional ByRef keytable As DataTable = Nothing) As DataSet
            Dim dataSet As New DataSet
            keytable = New DataTable("PID")
            Dim prop As System.Reflection.PropertyInfo, properties_ As System.Reflection.PropertyInfo(), tmpDataColumn As DataColumn
            properties_ = GetType(cPID).GetProperties
            For Each prop In properties_
                tmpDataColumn = New DataColumn(prop.Name, System.Type.GetType("System.String"))
                keytable.Columns.Add(tmpDataColumn)
            Next

            dataSet.Tables.Add(keytable)
            Return dataSet

        End Function

        ''' <summary>
        ''' Same pattern for cIface: a table named Iface with one String column per public property.
        ''' </summary>
        Public Function CreateNewDatabaseIFace(Optional ByRef keytable As DataTable = Nothing) As DataSet

            Dim dataSet As New DataSet
            keytable = New DataTable("Iface")

            Dim prop As System.Reflection.PropertyInfo, properties_ As System.Reflection.PropertyInfo(), tmpDataColumn As DataColumn
            properties_ = GetType(cIface).GetProperties

            For Each prop In properties_
                tmpDataColumn = New DataColumn(prop.Name, System.Type.GetType("System.String"))
                keytable.Columns.Add(tmpDataColumn)
            Next


            dataSet.Tables.Add(keytable)
            Return dataSet

        End Function

        ''' <summary>
        ''' Generic form of the builders above: any type's public properties become String columns
        ''' of a table with the given name.
        ''' </summary>
        Public Function CreateNewDatabaseAll(ByVal tablename As String, ByVal customType As Type) As DataSet


            Dim mdb As New DataSet
            Dim mytable As Object = New DataTable(tablename)
            Dim prop As System.Reflection.PropertyInfo, properties_ As System.Reflection.PropertyInfo(), tmpDataColumn As DataColumn
            properties_ = customType.GetProperties
            For Each prop In properties_
                tmpDataColumn = New DataColumn(prop.Name, System.Type.GetType("System.String"))
                mytable.Columns.Add(tmpDataColumn)
            Next
            mdb.Tables.Add(mytable)


            Return mdb

        End Function

        ''' <summary>
        ''' Returns True when the library file contains a type info whose GUID equals clsid,
        ''' ignoring case. For a coclass it records the default interface name (the coclass name
        ''' when that lookup fails) and the default event interface name; for other kinds the type's
        ''' own name becomes the default interface. A file that does not load returns False.
        ''' </summary>
        Public Function ExamineTLib(ByVal filename As String, ByVal clsid As String) As Boolean


            ExamineTLib = False
            On Error Resume Next
            Dim tlb As TypeLibInfo = ti.TypeLibInfoFromFile(filename)
            If Err.Number Then Exit Function
            On Error GoTo 0

            Dim z As TypeInfo
            For Each z In tlb.TypeInfos
                If z.GUID.ToLower = clsid.ToLower Then
                    If z.TypeKind = TypeKinds.TKIND_COCLASS Then
                        On Error Resume Next
                        p_defaultinterface = z.Name
                        p_defaultinterface = z.DefaultInterface.Name
                        p_eventinterface = z.DefaultEventInterface.Name
                        On Error GoTo 0
                    Else
                        p_defaultinterface = z.Name
                    End If
                    ExamineTLib = True
                    Exit For
                End If
            Next
            tlb = Nothing


        End Function
        ''' <summary>
        ''' Resolves a typelib GUID to a file path through the win32 entries under
        ''' HKCR\TYPELIB\&lt;guid&gt;. A single candidate is returned as is; with several, the file
        ''' with the highest product major version wins and ties go to the higher minor version,
        ''' e.g. 6.1 over 6.0 over 5.9. A successful lookup also sets TypelibCLSID and p_tlibguid.
        ''' </summary>
        Private Function FindTypelib(ByVal clsid As String) As String
            Dim typelibs As New SortedList
            Dim key As String

            FindTypelib = ""

            SearchForKeys("TYPELIB", clsid, typelibs)

            Select Case typelibs.Count
                'same typelib has been installed for more than one version
                Case 0
                    FindTypelib = ""
                Case 1
                    For Each key In typelibs.Keys
                        FindTypelib = key
                    Next
                Case Else
                    'shell dispatch !!

                    Dim item As String = ""
                    Dim best_item As String = ""
                    Dim max_version As Long = 0
                    Dim max_subversion As Long = 0

                    For Each item In typelibs.Keys
                        If Not FileIO.FileSystem.FileExists(item) Then
                            best_item = item
                            Exit For
                        End If
                        Dim myver As FileVersionInfo = FileVersionInfo.GetVersionInfo(item)
                        If myver.ProductMajorPart > max_version Then
                            max_version = myver.ProductMajorPart
                            max_subversion = myver.ProductMinorPart
                            best_item = item
                        ElseIf myver.ProductMajorPart = max_version Then
                            If myver.ProductMinorPart > max_subversion Then
                                max_subversion = myver.ProductMinorPart
                                best_item = item
                            End If
                        End If
                    Next
                    FindTypelib = best_item

            End Select

            If FindTypelib <> "" Then
                TypelibCLSID = clsid
                p_tlibguid = clsid
            End If

        End Function

        ''' <summary>
        ''' Reports whether a type, after following aliases with a GUID guard against repeats, is an
        ''' enum.
        ''' </summary>
        Private Function isEnum(ByRef ti As TypeInfo) As Boolean

            Dim kind As TypeKinds
            Dim tistore As String

            kind = TypeKinds.TKIND_MAX
            kind = ti.TypeKind
            tistore = ""
            While kind = TypeKinds.TKIND_ALIAS
                If tistore = ti.GUID Then Exit While
                tistore = ti.GUID
                kind = TypeKinds.TKIND_MAX
                On Error Resume Next

                ti = ti.ResolvedType.TypeInfo
                If Err.Number Then
                    kind = ti.TypeKind
                End If
                On Error GoTo 0
            End While

            If ti.TypeKind = TypeKinds.TKIND_ENUM Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Strips a trailing numeric version from a ProgID when the unversioned ProgID has a CurVer
        ''' key, e.g. "Foo.Bar.2" becomes "Foo.Bar" and True is returned. Names without a dot, with
        ''' a non-numeric last segment or without CurVer stay unchanged and give False.
        ''' </summary>
        Public Function GetResolvedPID(ByRef pid As String) As Boolean
            Dim indx As Integer = InStrRev(pid, ".")
            If indx = 0 Then Return False
            Dim vers As String = pid.Substring(indx)
            If IsNumeric(vers) Then
                Dim newpid As String = pid.Substring(0, indx - 1)
                Dim kay As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey(newpid & "\CurVer", False)
                If kay Is Nothing Then Return False
                kay.Close()
                pid = newpid
                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns the registry's spelling of a ProgID by scanning every top-level HKCR key name
        ''' for a case-insensitive match, or the input unchanged when none matches; the scan covers
        ''' the whole root, and GetObjectXML caches its result in resolvedPIDs.
        ''' </summary>
        Public Function CaseCorrectPID(ByVal pid As String) As String
            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey("", False)
            Dim subkeys = key.GetSubKeyNames()
            key.Close()
            Dim scanpid As String
            For Each scanpid In subkeys
                If scanpid.ToLower = pid.ToLower Then
                    CaseCorrectPID = scanpid
                    Exit Function
                End If
            Next
            Return pid
        End Function

        ''' <summary>
        ''' Finds the server file for a ProgID: CLSID from &lt;pid&gt;\CLSID or through CurVer, one
        ''' AutoConvertTo redirect, then LocalServer32 (isServer True) before InprocServer32. The
        ''' path is cleaned by RemoveIllegalPathComponents and expanded by FullPath; error codes
        ''' distinguish no CLSID, no server path, and a path that does not exist on disk.
        ''' </summary>
        Public Function GetExecutable(ByVal pid As String) As GetExecutableInfo


            Dim retinfo As New GetExecutableInfo

            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey(pid & "\CLSID", False)
            If key Is Nothing Then
                key = Registry.ClassesRoot.OpenSubKey(pid & "\CurVer", False)
                If Not key Is Nothing Then
                    pid = key.GetValue("")
                    key.Close()
                Else
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_clsid
                    Return retinfo
                End If
                key = Registry.ClassesRoot.OpenSubKey(pid & "\CLSID", False)
                If key Is Nothing Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_clsid
                    Return retinfo
                Else
                    retinfo.CLSID = key.GetValue("")
                    key.Close()
                End If
            Else
                retinfo.CLSID = key.GetValue("")
                key.Close()
            End If

            ' AutoConvertTo redirects once to the CLSID registered as the class's replacement; a
            ' chain of redirects is not followed further.
            key = Registry.ClassesRoot.OpenSubKey("CLSID\" & retinfo.CLSID & "\AutoConvertTo", False)
            If Not key Is Nothing Then
                retinfo.CLSID = key.GetValue("")
                key.Close()
            End If

            key = Registry.ClassesRoot.OpenSubKey("CLSID\" & retinfo.CLSID & "\LocalServer32", False)
            If Not key Is Nothing Then
                retinfo.isServer = True
                retinfo.Executable = FullPath(RemoveIllegalPathComponents(key.GetValue("")))
                If retinfo.Executable Is Nothing Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_exec
                End If
                If retinfo.Executable = "" Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_exec
                End If
                key.Close()
                If Not FileIO.FileSystem.FileExists(retinfo.Executable) Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_exec_does_not_exist
                End If
                Return retinfo
            End If

            key = Registry.ClassesRoot.OpenSubKey("CLSID\" & retinfo.CLSID & "\InprocServer32", False)
            If Not key Is Nothing Then
                retinfo.isServer = False
                retinfo.Executable = FullPath(RemoveIllegalPathComponents(key.GetValue("")))
                If retinfo.Executable Is Nothing Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_exec
                End If
                If retinfo.Executable = "" Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_exec
                End If
                key.Close()
                If Not FileIO.FileSystem.FileExists(retinfo.Executable) Then
                    retinfo.ErrorCode = GetExecutableInfo.errCodes.err_exec_does_not_exist
                End If
                Return retinfo
            End If

            retinfo.ErrorCode = GetExecutableInfo.errCodes.err_no_exec
            Return retinfo

        End Function

        ''' <summary>
        ''' Reduces a registered server command line to a bare path: UNC paths and empty input give
        ''' an empty string, quotes are removed, and the text is cut before the first "/", the first
        ''' " -" and the first ",". E.g. "C:\App\x.exe" /automation becomes C:\App\x.exe, and
        ''' x.dll,1 becomes x.dll.
        ''' </summary>
        Public Function RemoveIllegalPathComponents(ByVal exec As String) As String

            If exec Is Nothing Then Return ""

            If exec.StartsWith("\\") Then
                Return ""
            End If

            If exec Is Nothing Then Return ""

            exec = exec.Trim
            If exec = "" Then
                Return ""
            End If

            exec = Replace(exec, """", "")

            Dim indx As Integer = InStr(exec, "/")
            If indx > 0 Then
                exec = exec.Substring(0, indx - 1)
                exec = exec.Trim
            End If

            indx = InStr(exec, " -")
            If indx > 0 Then
                exec = exec.Substring(0, indx - 1)
                exec = exec.Trim
            End If

            indx = InStr(exec, ",")
            If indx > 0 Then
                exec = exec.Substring(0, indx - 1)
                exec = exec.Trim
            End If

            Return exec

        End Function

        ''' <summary>
        ''' Maps each registered library file, as a cleaned path, to its typelib GUID, keeping the
        ''' first GUID per file, by running FindTypelib for every key under HKCR\TYPELIB; this
        ''' leaves TypelibCLSID and p_tlibguid set by the last successful lookup.
        ''' </summary>
        Public Function GetRegisteredTypelibs() As SortedList
            Dim returnlist As New SortedList
            Dim key As Microsoft.Win32.RegistryKey = Registry.ClassesRoot.OpenSubKey("TYPELIB", False)
            Dim typelib As String
            Dim tf As String = ""

            For Each typelib In key.GetSubKeyNames
                Application.DoEvents()
                tf = FindTypelib(typelib)
                If tf <> "" Then
                    tf = RemoveIllegalPathComponents(tf)
                    If Not returnlist.ContainsKey(tf) Then
                        returnlist.Add(tf, typelib)
                    End If
                End If
            Next
            key.Close()

            Return returnlist
        End Function

        ''' <summary>
        ''' Cleans a registered path with RemoveIllegalPathComponents and expands it with FullPath.
        ''' </summary>
        Public Function CompletePath(ByVal path) As String
            Return FullPath(RemoveIllegalPathComponents(path))
        End Function

        ''' <summary>
        ''' Builds a member table for a script class in the editor document by scanning its tokens:
        ''' scanning starts after a token with ID 753007 whose text equals the class name, ignoring
        ''' case, and stops at ID 753002. Inside, 753005 and 753006 add read-only and write-only
        ''' Variant properties, 8000 with a Dim or Public assignment key adds a variable, and 10000
        ''' adds a method from GetCustomMethodDescription; names starting with class_ are skipped.
        ''' </summary>
        Public Function GetClassPrototype(ByRef editor1 As ActiproSoftware.SyntaxEditor.SyntaxEditor, ByVal name As String) As DataSet

            Dim liststore As DataSet

            doublechecker = New SortedList


            Dim prototypedbfinal As DataTable = Nothing

            liststore = CreateNewDatabase(prototypedbfinal)

            Dim token As TokenBase
            Dim memberkeyword As String = ""
            Dim inclass As Boolean = False
            For Each token In editor1.Document.Tokens
                If inclass Then
                    memberkeyword = editor1.Document.GetTokenText(token)
                    Select Case token.ID
                        Case 753005
                            If memberkeyword.ToLower.StartsWith("class_") Then

                            ElseIf doublechecker.ContainsKey(memberkeyword.ToLower) Then
                                Dim rows() As DataRow = prototypedbfinal.Select("Entry='" & memberkeyword & "'")
                                Dim drw As DataRow
                                For Each drw In rows
                                    drw.Item("FuncType") = 2
                                    drw.AcceptChanges()
                                Next
                            Else
                                AddManual(prototypedbfinal, memberkeyword, VarTypes.vtVariant, "", InvokeKindEnum.type_prop_r, "", "public property, defined in class """ & name & """")
                            End If


                        Case 753006
                            If memberkeyword.ToLower.StartsWith("class_") Then

                            ElseIf doublechecker.ContainsKey(memberkeyword.ToLower) Then
                                Dim rows() As DataRow = prototypedbfinal.Select("Entry='" & memberkeyword & "'")
                                Dim drw As DataRow
                                For Each drw In rows
                                    drw.Item("FuncType") = 2
                                    drw.AcceptChanges()
                                Next
                            Else
                                AddManual(prototypedbfinal, memberkeyword, VarTypes.vtVariant, "", InvokeKindEnum.type_prop_w, "", "public property, defined in class """ & name & """")
                            End If
                        Case 8000
                            Select Case token.Key.ToLower
                                Case "variableassignmentdim", "variableassignmentpublic"

                                    AddManual(prototypedbfinal, memberkeyword, VarTypes.vtVariant, "", InvokeKindEnum.type_variable, "", "defined in class """ & name & """")
                            End Select

                        Case 10000
                            If memberkeyword.ToLower.StartsWith("class_") Then


                            Else
                                PackXML(prototypedbfinal, GetCustomMethodDescription(editor1, token))

                            End If


                        Case 753002
                            Exit For
                    End Select


                Else
                    Select Case token.ID
                        Case 753007
                            memberkeyword = editor1.Document.GetTokenText(token)
                            If memberkeyword.ToLower = name.ToLower Then
                                inclass = True
                            End If
                    End Select
                End If
            Next

            Return liststore

        End Function

        ''' <summary>
        ''' Describes a Sub or Function declared in script from its tokens: the key SubNameObject
        ''' gives a sub returning VT_VOID, anything else a function returning VT_VARIANT. After the
        ''' name it reads arguments up to the closing bracket, each typed as VarType 12. On Error
        ''' Resume Next covers the whole body.
        ''' </summary>
        Public Function GetCustomMethodDescription(ByRef editor1 As ActiproSoftware.SyntaxEditor.SyntaxEditor, ByVal token As TokenBase) As cTypeLibInfo

            On Error Resume Next

            Dim retvalue As New cTypeLibInfo


            With retvalue
                If token.Key = "SubNameObject" Then
                    .FuncType = InvokeKindEnum.type_sub
                    .ReturnVarType = TliVarType.VT_VOID
                Else
                    .FuncType = InvokeKindEnum.type_function
                    .ReturnVarType = TliVarType.VT_VARIANT
                End If

                .Entry = editor1.Document.GetTokenText(token)

                Dim docomma As Boolean = False
                Dim isArg As Boolean = False
                Dim isByVal As Boolean = True
                Dim tokenStream As ActiproSoftware.SyntaxEditor.TokenStream
                tokenStream = editor1.Document.GetTokenStream(token)

                ' The first Read is discarded before the argument loop starts.
                token = tokenStream.Read
                Dim myargument As cTypeLibArgInfo
                ' Token 9000 ends the scan unless a comma came just before it. Identifier tokens
                ' 8020 and 8000 become an argument only while the argument flag is set, which
                ' tokens 40 and 34 set and adding an argument clears. Token 27 clears the local
                ' ByVal flag and 25 sets it; the flag is stored inverted in isByVal.
                Do
                    token = tokenStream.Read
                    Select Case token.ID
                        Case 9000
                            If docomma Then docomma = False Else Exit Do
                        Case 35 'comma
                            docomma = True
                        Case 40 'open bracket
                            isArg = True
                            isByVal = True
                        Case 30
                        Case 41 'close bracket
                            Exit Do
                        Case 8020, 8000

                            If isArg Then
                                myargument = New cTypeLibArgInfo
                                myargument.Name = editor1.Document.GetTokenText(token)
                                myargument.VarType = 12
                                myargument.isByVal = Not isByVal
                                .Arguments.Add(myargument)
                                myargument = Nothing
                                isArg = False
                            End If
                        Case 34
                            isArg = True
                            isByVal = True
                        Case 27
                            isByVal = False
                        Case 25
                            isByVal = True
                        ' Token 24 and any unlisted token leave through Exit Function, which
                        ' returns Nothing, since the result is only set by the final Return.
                        Case 24
                            ' end of file
                            Exit Function
                        Case Else
                            Exit Function
                    End Select
                Loop
                .ArgCount = .Arguments.Count
                .Help = "self-defined method"
            End With


            Return retvalue
        End Function

    End Class
End Namespace
