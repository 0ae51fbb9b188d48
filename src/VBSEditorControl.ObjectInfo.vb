' Works out which object type a chain of VBScript tokens, such as obj.Member.Member, finally
' refers to, and returns its type data to the editor. The first token picks where the chain
' starts: a script class, RegExp, a CreateObject ProgID, a GetObject moniker (winmgmts:, winnt: or
' ldap:), Err, WScript/WSH, or a declared variable. Each later token is looked up as an Entry row
' in the "Typelib" table of the current DataSet. When that row returns an object, the interface it
' names is loaded through _typelibgenerator.GetObjectXML and becomes the table for the next token.
' The cXMLInfo xi, the request rq, ds, rows, genericowner and bIsenumerator all carry state from
' one token to the next. A failure returns xi at once with ErrorNumber, ErrorToken and usually
' ErrorData set, while success returns xi with Data set to the last DataSet.
Imports ActiproSoftware.SyntaxEditor

Partial Friend Class VBSEditorControl
   Inherits UserControlEditorBase

#Region "Info Retrieval"

   ''' <summary>
   ''' result is a 1-based Collection of TokenBase items in source order, in which a Nothing entry
   ''' stands for a step with no name of its own; inffile is passed ByRef unchanged into every
   ''' GetObjectXML call made here.
   ''' </summary>
   Public Function GetObjectInfo(ByVal result As Collection, Optional ByRef inffile$ = "") As PSP.Components.EditorVBS.cXMLInfo
      ' dem Collection den ObjektNamen, seine PID und seinen IID entnehmen
      Dim i As Long, tmp As String, bIsenumerator As Boolean
      Dim _locked As Boolean = False
      ' On Error Resume Next covers the whole function, so a runtime error (for example reading
      ' rows(0) from an empty array or selecting from a missing table) does not raise but
      ' continues at the next statement.
      On Error Resume Next
      If _locked Then Return Nothing
      _locked = True
      Dim tb As TokenBase
      ' ds starts as an empty DataSet rather than Nothing, so the later "ds Is Nothing" checks
      ' only react to a GetObjectXML or provider call that produced no DataSet.
      Dim ds As New DataSet
      Dim rows() As DataRow = Nothing
      ' genericowner keeps the member row of the last step that returned an object; a following
      ' Nothing step falls back to its Alternate columns when the new interface has no Item entry.
      Dim genericowner As DataRow = Nothing
      Dim xi As New PSP.Components.EditorVBS.cXMLInfo
      ' Set at each member step from that row's isEnumerator column and read by the Nothing step
      ' that follows it.
      bIsenumerator = False

      ' One request object is reused for every lookup, so Kind, WMIClass and WMINamespace set in
      ' an earlier step stay in place until a later step overwrites or resets them.
      Dim rq As New PSP.Components.EditorVBS.cRequestInfo("vbscript", "", "")

      ' i counts tokens from 1, matching Collection indexing, so result(i - 1) is the token just
      ' before the current one and is used as the error token for Nothing steps.
      i = 0

      Dim tmpresult As PSP.Components.EditorVBS.cReturnTypelib

      ' allptrs is set by the WinNT and LDAP provider calls, which load ds and rows themselves;
      ' while it is True the generic member lookup for that token is skipped.
      Dim allptrs As Boolean

      ' wscript/wsh vor createobject/getobject raus
      If result.Count > 1 Then
         ' Removing the qualifier makes CreateObject or GetObject the first token, so
         ' WScript.CreateObject("x") goes through the i = 1 path exactly like CreateObject("x");
         ' this only happens when token 1 has ID 1 and token 2 is one of those two calls.
         tb = CType(result(1), TokenBase)
         If tb.ID = 1 Then
            Select Case SyntaxEditorMain.Document.GetTokenText(tb).ToLower
               Case "wscript", "wsh"
                  tb = CType(result(2), TokenBase)
                  Select Case SyntaxEditorMain.Document.GetTokenText(tb).ToLower
                     Case "createobject", "getobject"
                        ' After Remove(1) the remaining items shift down by one, so the For Each
                        ' below starts at the former second token.
                        result.Remove(1)
                  End Select
            End Select
         End If
      End If

      ' Each pass resolves one token against the interface left by the previous pass, so the order
      ' of tokens in result is the order of member access.
      For Each tb In result
         i = i + 1
         ' A Nothing entry is resolved through the interface already loaded, either by its Item
         ' entry or by the previous member's enumerator data.
         If tb Is Nothing Then

            ' Set when the WinNT enumerator case has already loaded a table, so the Item lookup
            ' below is skipped for this step.
            Dim flagAlreadyGotTypelib = False

            ' For a WinNT object whose previous member was an enumerator, the interface comes from
            ' activeds.tlb with a WINNT "common" request instead of through an Item entry.
            If xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWINNT Then
               If bIsenumerator Then
                  ' rows(0) here is the first non-event row of the interface loaded by the
                  ' previous step.
                  xi.UsedInterface = rows(0)("GUIDName").ToString
                  xi.TypeLib = "activeds.tlb"
                  rq.Name = "common"
                  rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WINNT
                  rq.Typelib = xi.TypeLib
                  ' XML für Interface des Typlib lesen
                  ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                  ' "isevent is null" keeps every row without an isevent value, so event entries
                  ' are left out of the member table used by the next token.
                  rows = ds.Tables("Typelib").Select("isevent is null")
                  flagAlreadyGotTypelib = True
               End If
            End If

            If Not flagAlreadyGotTypelib Then
               ' Item is the entry looked up for an indexed step; DataTable.Select compares
               ' strings without case sensitivity by default.
               rows = ds.Tables("Typelib").Select("Entry='Item'")
               ' No Item entry and no enumerator: errorNoEnumerator is reported on the token
               ' before the Nothing entry, since that token names the object being indexed.
               If rows.Length = 0 And Not bIsenumerator Then
                  xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoEnumerator
                  xi.ErrorToken = CType(result(i - 1), TokenBase)
                  _locked = False
                  Return xi
               End If
               ' No Item entry but the previous member is an enumerator: genericowner's Alternate
               ' columns describe the element type, and only return type code 9 leads on to
               ' another interface.
               If rows.Length = 0 Then
                  If genericowner("AlternateReturnVarType") = 9 Then
                     xi.UsedInterface = genericowner("AlternateGUIDName").ToString
                     xi.TypeLib = genericowner("AlternateTypelib").ToString
                     rq.Name = xi.UsedInterface
                     rq.Typelib = xi.TypeLib
                     ' XML für Interface des Typlib lesen
                     ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                     rows = ds.Tables("Typelib").Select("isevent is null")
                  Else
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoObject
                     xi.ErrorData = genericowner("AlternateReturnVarType").ToString
                     xi.ErrorToken = CType(result(i - 1), TokenBase)
                     xi.ErrorObjectInfo = genericowner
                     _locked = False
                     Return xi
                  End If
               ElseIf rows(0)("ReturnVarType") = 9 Then
                  xi.UsedInterface = rows(0)("GUIDName").ToString
                  xi.TypeLib = rows(0)("Typelib").ToString
                  ' rq.WMIClass is taken from xi.ClassName before the WMI check, so a class found
                  ' by an earlier ExecQuery, InstancesOf or Get step goes with the request.
                  rq.WMIClass = xi.ClassName
                  rq.Name = xi.UsedInterface
                  rq.Typelib = xi.TypeLib
                  ' Only an ISWbemObject item switches the request to the WMI kind with the
                  ' current class and namespace, so the members of that specific WMI class are
                  ' loaded.
                  If xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI Then
                     Select Case rows(0)("GUIDName").ToString.ToLower
                        Case "iswbemobject"
                           rq.WMIClass = xi.ClassName
                           rq.WMINamespace = xi.WMINameSpace
                           rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WMI
                     End Select
                  End If
                  ' XML für Interface des Typlib lesen
                  ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                  ' A request that yields no DataSet is reported as an unknown WMI class, with
                  ' xi.ClassName as the data.
                  If ds Is Nothing Then
                     xi.ErrorToken = tb
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass
                     xi.ErrorData = xi.ClassName
                     _locked = False
                     Return xi
                  End If
                  rows = ds.Tables("Typelib").Select("isevent is null")
               Else
                  xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoObject
                  xi.ErrorData = rows(0)("ReturnVarType").ToString
                  xi.ErrorToken = CType(result(i - 1), TokenBase)
                  xi.ErrorObjectInfo = rows(0)
                  _locked = False
                  Return xi
               End If
            End If
         Else
            ' The first token decides the starting object; every later token is treated as a
            ' member of the object built so far.
            If i = 1 Then
               tmp = SyntaxEditorMain.Document.GetTokenText(tb).ToLower
               ' Tokens with ID 753008 are resolved as a class: "regexp" maps to the ProgID
               ' vbscript.regexp, and any other name gets a prototype that GetClassPrototype
               ' builds from the editor's text.
               If tb.ID = 753008 Then

                  Select Case tmp
                     Case "regexp"
                        xi.UsedInterface = "vbscript.regexp"
                        rq.PID = "vbscript.regexp"
                        rq.Name = ""
                        rq.Typelib = ""
                        rq.IsBasic = True
                        ' XML für Interface des Typlib lesen
                        ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                        If ds Is Nothing Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidPID
                           xi.ErrorData = "vbscript.regexp"
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        rows = ds.Tables("Typelib").Select("isevent is null")
                     Case Else
                        ' XML für Interface des Typlib lesen
                        ds = _typelibgenerator.GetClassPrototype(SyntaxEditorMain, tmp)
                        rows = ds.Tables("Typelib").Select("isevent is null")
                        ' The interface name uses the lowercased token text, so a class declared
                        ' as MyClass gives "Class_myclass".
                        xi.UsedInterface = "Class_" & tmp
                  End Select
               ElseIf tmp = "createobject" Then
                  ' GetArgs returns the call's arguments, each of them a Collection of tokens;
                  ' args(1) is turned into a string value, so a call without arguments or with an
                  ' empty first argument gives errorNoPID.
                  Dim args As Collection = GetArgs(tb)
                  If args.Count = 0 Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If
                  Dim PID$ = _helper.GetTokenTextAsStringResolved(CType(args(1), Collection))

                  If PID = "" Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If
                  ' The ProgID itself serves as the interface name and as rq.PID; Name and Typelib
                  ' are cleared so that no values from earlier steps go with the request.
                  xi.UsedInterface = PID
                  rq.PID = PID
                  rq.Name = ""
                  rq.Typelib = ""
                  rq.IsBasic = True
                  ' XML für Interface des Typlib lesen
                  ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                  If ds Is Nothing Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidPID
                     xi.ErrorData = PID
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If

                  rows = ds.Tables("Typelib").Select("isevent is null")

                  ' A CreateObject of WbemScripting.SWbemLocator (compared without case) switches
                  ' to the WMI kind with namespace root\cimv2, so later ExecQuery, InstancesOf and
                  ' Get tokens take the WMI branch.
                  If PID.ToLower = "wbemscripting.swbemlocator" Then
                     xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI
                     xi.WMINameSpace = "root\cimv2"
                  End If
               ElseIf tmp = "getobject" Then
                  Dim args As Collection = GetArgs(tb)
                  If args.Count = 0 Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoMoniker
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If
                  ' The moniker string keeps its original case for the parsers, while the prefix
                  ' tests below use the lowercased copy.
                  Dim Moniker$ = GetTokenTextAsStringResolved(CType(args(1), Collection))
                  ' Padding with 20 spaces keeps the Substring calls from failing on short
                  ' monikers; "winnt:" becomes 26 characters, Substring(0, 9) gives "winnt:   ",
                  ' which is not "winmgmts:", and Substring(0, 6) then matches "winnt:".
                  Dim tmp2$ = Moniker.ToLower & Space(20)
                  Dim wmiinfo As PSP.Components.EditorVBS.cWMIInfo
                  If tmp2.Substring(0, 9) = "winmgmts:" Then
                     wmiinfo = ParseWMI(Moniker)
                     ' Only url_wrong_prefix fills in the error fields; for any other nonzero
                     ' ErrorCode, xi is returned with the values it has at this point.
                     If wmiinfo.ErrorCode <> PSP.Components.EditorVBS.cWMIInfo.errorcodes.no_error Then
                        Select Case wmiinfo.ErrorCode
                           Case PSP.Components.EditorVBS.cWMIInfo.errorcodes.url_wrong_prefix
                              xi.ErrorToken = tb
                              xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                              xi.ErrorData = Moniker
                        End Select
                        _locked = False
                        Return xi
                     End If
                     ' Without a class in the moniker the request targets the WMI service
                     ' interface G_WMI_IFACE; with a class it targets ISWbemObject and, below, a
                     ' class-specific WMI request.
                     If wmiinfo.WMIClass = "" Then
                        xi.ClassName = VBSGlobals.G_WMI_IFACE
                        xi.UsedInterface = VBSGlobals.G_WMI_IFACE
                        rq.Name = VBSGlobals.G_WMI_IFACE
                        rq.IsBasic = True
                     Else
                        xi.ClassName = "ISWBemObject"
                        xi.UsedInterface = wmiinfo.WMIClass
                        rq.Name = "ISWBemObject"
                     End If
                     ' xi.ClassName ends up as the moniker's class, which is empty when none was
                     ' given, and later WMI steps send it as rq.WMIClass.
                     xi.ClassName = wmiinfo.WMIClass
                     xi.TypeLib = "wbemdisp.tlb"
                     xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI
                     xi.WMINameSpace = wmiinfo.WMINamespace
                     rq.PID = "WMI"
                     rq.Typelib = xi.TypeLib
                     rq.WMINamespace = wmiinfo.WMINamespace
                     ' Kind and WMIClass are set only for a named class; otherwise rq.Kind keeps
                     ' its current value.
                     If wmiinfo.WMIClass <> "" Then
                        rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WMI
                        rq.WMIClass = wmiinfo.WMIClass
                     End If

                     ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                     If ds Is Nothing Then
                        xi.ErrorToken = tb
                        xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass
                        xi.ErrorData = wmiinfo.WMIClass
                        _locked = False
                        Return xi
                     End If
                     rows = ds.Tables("Typelib").Select("isevent is null")
                  Else
                     ' winnt: monikers are passed to ParseWinNT, whose ADSIClass becomes the
                     ' interface, class name and request name for a WINNT request against
                     ' activeds.tlb.
                     If tmp2.Substring(0, 6) = "winnt:" Then
                        Dim winntinfo As PSP.Components.EditorVBS.cWinNTInfo = ParseWinNT(Moniker)

                        xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWINNT
                        xi.UsedInterface = winntinfo.ADSIClass
                        xi.ClassName = winntinfo.ADSIClass
                        xi.TypeLib = "activeds.tlb"
                        rq.Name = xi.ClassName
                        rq.PID = "WinNT"
                        rq.Typelib = xi.TypeLib
                        rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WINNT
                        rq.IsBasic = True

                        ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                        If ds Is Nothing Then
                           xi.ErrorToken = tb
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                           xi.ErrorData = Moniker
                           _locked = False
                           Return xi
                        End If
                        rows = ds.Tables("Typelib").Select("isevent is null")
                     Else
                        ' ldap: monikers go through ParseLDAP; the four error codes listed below
                        ' all give errorInvalidMoniker, and any other code is taken as a valid
                        ' ADSI class.
                        If tmp2.Substring(0, 5) = "ldap:" Then
                           Dim ldapinfo As PSP.Components.EditorVBS.cLDAPInfo = ParseLDAP(Moniker)
                           Select Case ldapinfo.ErrorCode
                              Case PSP.Components.EditorVBS.cLDAPInfo.errorcodes.moniker_case_wrong
                                 xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                                 xi.ErrorData = Moniker
                                 xi.ErrorToken = tb
                                 _locked = False
                                 Return xi
                              Case PSP.Components.EditorVBS.cLDAPInfo.errorcodes.moniker_incomplete
                                 xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                                 xi.ErrorData = Moniker
                                 xi.ErrorToken = tb
                                 _locked = False
                                 Return xi
                              Case PSP.Components.EditorVBS.cLDAPInfo.errorcodes.url_invalid
                                 xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                                 xi.ErrorData = Moniker
                                 xi.ErrorToken = tb
                                 _locked = False
                                 Return xi
                              Case PSP.Components.EditorVBS.cLDAPInfo.errorcodes.url_wrong_prefix
                                 xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                                 xi.ErrorData = Moniker
                                 xi.ErrorToken = tb
                                 _locked = False
                                 Return xi
                              Case Else
                                 xi.UsedInterface = ldapinfo.ADSIClass
                                 xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeLDAP
                                 xi.ClassName = ldapinfo.ADSIClass
                                 xi.TypeLib = "activeds.tlb"
                                 rq.Name = xi.ClassName
                                 rq.PID = "LDAP"
                                 rq.Typelib = xi.TypeLib
                                 rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.LDAP
                                 rq.IsBasic = True

                                 ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                                 If ds Is Nothing Then
                                    xi.ErrorToken = tb
                                    xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                                    xi.ErrorData = Moniker
                                    _locked = False
                                    Return xi
                                 End If
                           End Select
                        Else
                           ' A moniker with any other prefix is rejected as invalid.
                           xi.ErrorToken = tb
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker
                           xi.ErrorData = Moniker
                           _locked = False
                           Return xi
                        End If
                     End If
                  End If
               ElseIf tmp = "err" Then
                  ' Err resolves to the ErrObj interface from vbscript.dll.
                  xi.UsedInterface = "ErrObj"
                  rq.PID = "Err"
                  rq.Typelib = "vbscript.dll"
                  rq.Name = "ErrObj"
                  rq.IsBasic = True
                  ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                  rows = ds.Tables("Typelib").Select("isevent is null")
               ElseIf tmp = "wscript" Or tmp = "wsh" Then
                  ' WScript or WSH on its own resolves through the "wscript" PID with Name and
                  ' Typelib cleared.
                  xi.UsedInterface = "wscript"
                  rq.PID = "wscript"
                  rq.Typelib = ""
                  rq.Name = ""
                  rq.IsBasic = True
                  ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                  rows = ds.Tables("Typelib").Select("isevent is null")
               ElseIf tb.Key.ToLower = "variableassignmentdeclare" Then
                  'dim Q as new Object
                  tmpresult = New PSP.Components.EditorVBS.cReturnTypelib
                  ' A declaring token such as "dim Q as new Object" is resolved by a request built
                  ' from that token; both err_no_error and err_loaded_from_file count as success.
                  tmpresult = _typelibgenerator.GetObjectXML(CreateRequestInfoForDeclare(tb), False, inffile)
                  Select Case tmpresult.Err
                     Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_no_error, _
                        PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_loaded_from_file

                        xi.Data = tmpresult.DataSet
                        ds = tmpresult.DataSet

                        ' For declared objects the interface name is set to
                        ' VBSGlobals.xmlfilepathname instead of a type name.
                        xi.UsedInterface = VBSGlobals.xmlfilepathname
                        rq.PID = ""

                     Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_typelib_not_found
                        xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorDeclare
                        xi.ErrorToken = tb
                        _locked = False
                        Return xi
                  End Select

               End If
            Else
               ' tmp is the lowercased member name; it is used for the WMI and provider checks and
               ' as the Entry filter below.
               tmp = SyntaxEditorMain.Document.GetTokenText(tb).ToLower
               allptrs = False

               ' A declaring token after the first position ends the resolution at once: xi is
               ' returned with that token's result, or with errorDeclare, and any later tokens are
               ' ignored.
               If tb.Key.ToLower = "variableassignmentdeclare" Then

                  tmpresult = New PSP.Components.EditorVBS.cReturnTypelib
                  tmpresult = _typelibgenerator.GetObjectXML(CreateRequestInfoForDeclare(tb), False, inffile)
                  Select Case tmpresult.Err
                     Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_no_error, _
                        PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_loaded_from_file
                        xi.Data = tmpresult.DataSet
                        xi.UsedInterface = VBSGlobals.xmlfilepathname
                     Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_typelib_not_found
                        xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorDeclare
                        xi.ErrorToken = tb
                  End Select
                  _locked = False
                  Return xi
               End If

               ' In a WMI chain, ExecQuery, InstancesOf and Get only record the target class in
               ' xi.ClassName; allptrs stays False, so the member itself is still looked up in the
               ' generic path below, and the class is used once an ISWbemObject is reached.
               If xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI Then
                  Select Case tmp.ToLower
                     Case "execquery"
                        Dim args As Collection = GetArgs(tb)
                        If args.Count = 0 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        Dim prop = GetTokenTextAsStringResolved(CType(args(1), Collection))
                        If prop = "" Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If

                        ' ParseWQL supplies the class named in the query; when it reports an
                        ' error, xi.ClassName keeps its earlier value and the step continues.
                        Dim wmiquery = ParseWQL(prop)
                        If wmiquery.ErrorCode = PSP.Components.EditorVBS.cWQLInfo.EnumErrors.NoError Then
                           xi.ClassName = wmiquery.WMIClass
                        Else
                           _locked = False
                        End If

                     Case "instancesof"
                        Dim args As Collection = GetArgs(tb)
                        If args.Count = 0 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        Dim classname = GetTokenTextAsStringResolved(CType(args(1), Collection))
                        If classname = "" Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If

                        xi.ClassName = classname

                     Case "get"
                        Dim args As Collection = GetArgs(tb)
                        If args.Count = 0 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        Dim prop = GetTokenTextAsStringResolved(CType(args(1), Collection))

                        If prop = "" Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        ' Only the text before the first "=" is kept as the class; for
                        ' "MyClass='a'" InStr returns 8, and Substring(0, 7) with Trim gives
                        ' "MyClass".
                        Dim pp = InStr(prop, "=")
                        If pp > 0 Then
                           prop = prop.ToString.Substring(0, pp - 1).Trim
                        End If

                        xi.ClassName = prop
                  End Select

               ElseIf xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWINNT Then
                  ' Moniker bearbeiten, winnt provider conclusions
                  Select Case tmp.ToLower
                     ' For WinNT objects these calls take the first argument as the ADSI class and
                     ' load its interface directly; err_Unknown_ADSIClass gives
                     ' errorUnknownADSIClass with the class name, and any other failure gives
                     ' errorUnknownWMIClass.
                     Case "getobject", "create", "delete"
                        Dim args As Collection = GetArgs(tb)
                        If args.Count = 0 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        Dim Moniker = GetTokenTextAsStringResolved(CType(args(1), Collection))
                        If Moniker = "" Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWINNT

                        xi.UsedInterface = Moniker
                        xi.ClassName = Moniker
                        xi.TypeLib = "activeds.tlb"
                        rq.Name = xi.UsedInterface
                        rq.PID = "WinNT"
                        rq.Typelib = xi.TypeLib
                        rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WINNT
                        Dim xmlreader = _typelibgenerator.GetObjectXML(rq, False, inffile)
                        Select Case xmlreader.Err
                           Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_no_error, _
                               PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_loaded_from_file
                              ds = xmlreader.DataSet
                           Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_Unknown_ADSIClass
                              xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownADSIClass
                              xi.ErrorData = rq.Name
                              xi.ErrorToken = tb
                              _locked = False
                              Return xi

                           Case Else
                              xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass
                              xi.ErrorData = rq.WMIClass
                              xi.ErrorToken = tb
                              _locked = False
                              Return xi
                        End Select

                        rows = ds.Tables("Typelib").Select("isevent is null")
                        ' Setting allptrs tells the code below that this token has already loaded
                        ' its interface, so no Entry lookup is done for it.
                        allptrs = True
                  End Select
               ElseIf xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeLDAP Then
                  ' Moniker bearbeiten, ldap provider conclusions
                  Select Case tmp.ToLower
                     ' LDAP objects are handled the same way as WinNT, with "LDAP" as the PID and
                     ' the LDAP request kind.
                     Case "getobject", "create", "delete"
                        Dim args As Collection = GetArgs(tb)
                        If args.Count = 0 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        Dim Moniker = GetTokenTextAsStringResolved(CType(args(1), Collection))
                        If Moniker = "" Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID
                           xi.ErrorToken = tb
                           _locked = False
                           Return xi
                        End If
                        xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeLDAP

                        xi.UsedInterface = Moniker
                        xi.ClassName = Moniker
                        xi.TypeLib = "activeds.tlb"
                        rq.Name = xi.UsedInterface
                        rq.PID = "LDAP"
                        rq.Typelib = xi.TypeLib
                        rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.LDAP
                        Dim xmlreader = _typelibgenerator.GetObjectXML(rq, False, inffile)
                        Select Case xmlreader.Err
                           Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_no_error, _
                               PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_loaded_from_file
                              ds = xmlreader.DataSet
                           Case PSP.Components.EditorVBS.cReturnTypelib.Errorcode.err_Unknown_ADSIClass
                              xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownADSIClass
                              xi.ErrorData = rq.Name
                              xi.ErrorToken = tb
                              _locked = False
                              Return xi

                           Case Else
                              xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass
                              xi.ErrorData = rq.WMIClass
                              xi.ErrorToken = tb
                              _locked = False
                              Return xi
                        End Select

                        rows = ds.Tables("Typelib").Select("isevent is null")
                        allptrs = True

                  End Select
               End If

               ' Generic member step: find tmp as an Entry in the current table, check that it
               ' returns an object, and load that object's interface for the next token.
               If (Not allptrs) Then
                  ' No DataSet here means the previous step did not load an interface to look the
                  ' member up in.
                  If ds Is Nothing Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoEnumerator
                     xi.ErrorData = tmp
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If
                  ' The member name is placed directly inside the filter's quotes; a name with no
                  ' matching Entry gives errorNoMember with that name.
                  rows = ds.Tables("Typelib").Select("Entry='" & tmp & "'")
                  If rows.Length = 0 Then
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoMember
                     xi.ErrorData = tmp
                     xi.ErrorToken = tb
                     _locked = False
                     Return xi
                  End If

                  ' Only ReturnVarType 9 continues the chain; any other value ends it with
                  ' errorNoObject, and the member's row is kept in ErrorObjectInfo.
                  If rows(0)("ReturnVarType") = 9 Then
                     If xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI Then
                        Select Case rows(0)("GUIDName").ToString.ToLower
                           Case "iswbemobject"
                              rq.WMIClass = xi.ClassName
                              rq.WMINamespace = xi.WMINameSpace
                              rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.WMI
                        End Select

                     End If

                     Dim flagNeedToAlterGUIDName = False
                     ' A null isEnumerator marks an ordinary member; otherwise the member is an
                     ' enumerator, and calling it with arguments switches to its Alternate
                     ' columns, whose AlternateReturnVarType must also be 9.
                     If rows(0)("isEnumerator") Is DBNull.Value Then
                        bIsenumerator = False
                     Else
                        bIsenumerator = True
                        If GetArgs(tb).Count > 0 Then flagNeedToAlterGUIDName = True
                     End If

                     If flagNeedToAlterGUIDName Then
                        xi.UsedInterface = rows(0)("AlternateGUIDName").ToString
                        xi.TypeLib = rows(0)("AlternateTypelib").ToString
                        If rows(0)("AlternateReturnVarType") <> 9 Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoObject
                           xi.ErrorData = rows(0)("AlternateReturnVarType").ToString
                           xi.ErrorToken = tb
                           xi.ErrorObjectInfo = rows(0)
                           _locked = False
                           Return xi
                        End If

                     Else
                        ' Without arguments the member's own GUIDName is the next interface; a
                        ' name starting with "Enum_" is reported as errorEnum instead of being
                        ' loaded.
                        xi.UsedInterface = rows(0)("GUIDName").ToString

                        If xi.UsedInterface.StartsWith("Enum_") Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorEnum
                           xi.ErrorData = xi.UsedInterface
                           xi.ErrorToken = tb
                           xi.ErrorObjectInfo = rows(0)
                           _locked = False
                           Return xi
                        End If

                        xi.TypeLib = rows(0)("Typelib").ToString
                     End If

                     ' XML für Interface des Typlib lesen
                     rq.Name = xi.UsedInterface
                     ' ISWbemObjectSet and ISWbemObject keep the WMI request kind, so the class
                     ' and namespace travel on to their items and members. Every other interface
                     ' resets Kind to NONE, so a class-specific WMI request set in an earlier step
                     ' does not carry into an unrelated interface.
                     Select Case rq.Name.ToLower
                        Case "iswbemobjectset", "iswbemobject"
                        Case Else
                           rq.Kind = PSP.Components.EditorVBS.cRequestInfo.specialKind.NONE
                     End Select

                     rq.Typelib = xi.TypeLib
                     ' On a missing DataSet, WMI chains report namespace and class joined by a
                     ' colon, for example "root\cimv2:Win32_Foo"; other chains report
                     ' errorUnknownObject with the interface name.
                     ds = _typelibgenerator.GetObjectXML(rq, False, inffile).DataSet
                     If ds Is Nothing Then
                        If xi.Kind = PSP.Components.EditorVBS.cXMLInfo.TypeKind.typeWMI Then
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass
                           xi.ErrorData = rq.WMINamespace & ":" & rq.WMIClass
                           xi.ErrorToken = tb
                        Else
                           xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownObject
                           xi.ErrorToken = tb
                           xi.ErrorData = xi.UsedInterface
                        End If
                        _locked = False
                        Return xi
                     End If

                     ' The member row must be saved before rows is replaced by the new interface's
                     ' table, because a following Nothing step may need its Alternate columns.
                     genericowner = rows(0)
                     rows = ds.Tables("Typelib").Select("isevent is null")
                  Else
                     xi.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoObject
                     xi.ErrorData = rows(0)("ReturnVarType").ToString
                     xi.ErrorToken = tb
                     xi.ErrorObjectInfo = rows(0)
                     _locked = False
                     Return xi
                  End If
               End If
            End If

            tmp = SyntaxEditorMain.Document.GetTokenText(tb)
         End If
      Next
      ' After the last token, ds holds the table of the final interface, and that becomes xi.Data
      ' for the caller.
      xi.Data = ds
      _locked = False
      Return xi

   End Function
#End Region

End Class
