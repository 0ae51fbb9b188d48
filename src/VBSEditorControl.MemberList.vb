' Parses the VBScript in the syntax editor's token stream, fills the IntelliPrompt member list
' from type library datasets, and splits object monikers and WQL text into info objects. GetArgs
' collects the argument tokens that follow a call. GetTokenTextAsStringResolved turns such an
' argument into text, using GetVarContent, which walks back to the nearest earlier occurrence of a
' variable and recurses through what GetVarAssignments collects after its "=".
' CreateRequestInfoForDeclare and the Parse* functions turn moniker text into request or info
' objects. DoMemberlist caches the list built for an id in _memberlist and _oldlist. Most
' functions run under On Error Resume Next, so a failing statement is skipped instead of raising.
Imports TracerX
Imports System.IO.Path
Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components.EditorVBS
Imports PSP.WSHDBG.Debugger

Partial Friend Class VBSEditorControl
    Inherits UserControlEditorBase

#Region "Member"

#End Region

#Region "Memberlist"

    ''' <summary>
    ''' Returns one Collection of tokens per argument, indexed from 1 as VB Collections are. For
    ''' Foo(a,b(1)): "(" at level 0 opens argument 1 and stores a; the comma at level 1 opens
    ''' argument 2, which stores b and 1; both parentheses only move the level; the next token at
    ''' level 0 ends the scan.
    ''' </summary>
    Public Function GetArgs(ByVal token As TokenBase) As Collection
        On Error Resume Next
        Dim i As Long
        Dim array_open As Boolean
        Dim memberoperator_found As Boolean
        Dim continuation_found As Boolean
        Dim klammer_level As Long
        Dim args As New Collection
        Dim tmptoken As TokenBase

        klammer_level = 0
        continuation_found = False
        i = 0
        array_open = False
        memberoperator_found = False
        Dim ts As TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(Me.SyntaxEditorMain.Document.Tokens.IndexOf(token.StartOffset))
        ' Discards the first token read, the one at the starting index, so the loop begins with
        ' the tokens after it.
        ts.Read()
        Do While Not ts.IsDocumentEnd
            tmptoken = CType(ts.Read, TokenBase)
            Select Case tmptoken.ID
                Case 40 ' Klammer auf "("
                    ' Only the outermost "(" opens a new argument; inner ones just raise
                    ' klammer_level. Parenthesis tokens are never stored in any argument.
                    If klammer_level = 0 Then
                        'Klammer gleich 0 --> Funktionsaufruf angefangen
                        'Neues Argument in args einfügen
                        args.Add(New Collection)
                        i += 1
                        array_open = True
                    End If
                    klammer_level += 1
                Case 41 ' Klammer zu ")"
                    klammer_level -= 1
                ' Token ID 35 lets exactly one following ID 9000 token pass, and the flag is
                ' cleared when it is used; any other 9000 token ends the scan.
                Case 35
                    continuation_found = True
                Case 9000
                    'Zeilenumbruch, nur in Ausnahmefällen zulassen
                    If continuation_found Then
                        continuation_found = False
                    Else
                        Exit Do
                    End If
                Case 34 ' ,
                    ' Commas at level 1 separate arguments. Deeper commas belong to a nested call
                    ' and are kept as ordinary tokens. A comma at level 0 ends the scan.
                    If klammer_level = 1 Then
                        'Leeres Token einfügen als Platzhalter für null
                        args.Add(New Collection)
                        i += 1
                    ElseIf klammer_level = 0 Then
                        Exit Do
                    Else
                        CType(args.Item(i), Collection).Add(tmptoken)
                    End If
                ' Token ID 30 changes how the next token at level 0 is treated, as handled in Case
                ' Else below.
                Case 30
                    memberoperator_found = True
                Case Else
                    If klammer_level = 0 Then
                        ' Once an argument list has been opened and its level is back at 0, any
                        ' further token ends the scan, so nothing after the closing ")" is
                        ' collected.
                        If array_open Then
                            Exit Do
                        Else
                            If memberoperator_found Then
                                ' Opens an argument without a "(" and puts the level at 1, so the
                                ' following tokens are stored in it and the same comma and
                                ' line-break rules apply. The token that opens it is not stored.
                                array_open = True
                                args.Add(New Collection)
                                i += 1
                                klammer_level += 1
                            Else
                                'Ende ist erreicht, exit!
                                Exit Do
                            End If
                        End If
                    Else
                        CType(args.Item(i), Collection).Add(tmptoken)
                    End If
            End Select
        Loop
        ' Empty when the token is followed by neither "(" nor the ID 30 pattern.
        Return args
    End Function

    ''' <summary>
    ''' Joins the text of one argument's tokens. Tokens with ID 100022 add their literal text,
    ''' tokens with ID 32 add their value resolved through GetVarContent, and every other token is
    ''' dropped.
    ''' </summary>
    Public Function GetTokenTextAsStringResolved(ByRef coll As Collection) As String
        On Error Resume Next
        Dim temp As TokenBase
        Dim enumer As IEnumerator
        GetTokenTextAsStringResolved = ""
        enumer = coll.GetEnumerator
        Do While enumer.MoveNext
            temp = CType(enumer.Current, TokenBase)
            If temp.ID = 100022 Then ' Konstante in string
                GetTokenTextAsStringResolved &= Me.SyntaxEditorMain.Document.GetTokenText(temp)
            ElseIf temp.ID = 32 Then ' Variable in string
                'Hole Variablen content und füge Ihn anstatt der Variablen ein, nur ohne das Anführungszeichen
                GetTokenTextAsStringResolved &= GetVarContent(temp)
            End If
        Loop
        ' Some enumerators implement IDisposable, so the enumerator is disposed once iteration is
        ' done.
        If TypeOf enumer Is IDisposable Then TryCast(enumer, IDisposable).Dispose()
    End Function

    ''' <summary>
    ''' Reads backwards from the token and stops at the first earlier ID 32 token whose text matches
    ''' the variable name, ignoring case. Only that nearest occurrence is used. If it has no
    ''' assignment, the result is empty; if it has one, the collected tokens are concatenated.
    ''' </summary>
    Public Function GetVarContent(ByVal token As TokenBase) As String
        On Error Resume Next
        'Hole Variablen content und füge Ihn anstatt der Variablen ein, nur ohne das Anführungszeichen
        Dim ts As TokenStream
        Dim tmptoken As TokenBase
        Dim tmpcoll As Collection
        Dim found As Boolean
        ts = Me.SyntaxEditorMain.Document.GetTokenStream(Me.SyntaxEditorMain.Document.Tokens.IndexOf(token.StartOffset))
        found = False
        Dim varname As String
        varname = Me.SyntaxEditorMain.Document.GetTokenText(token).ToLower
        'Clear, da rekursiv aufgerufen
        GetVarContent = ""
        ' Position 0 is the document start, so the loop stops there when no earlier occurrence of
        ' the name exists.
        Do While ts.Position <> 0
            tmptoken = CType(ts.ReadReverse, TokenBase)
            Select Case tmptoken.ID
                Case 32 ' Variable selbst
                    If Me.SyntaxEditorMain.Document.GetTokenText(tmptoken).ToLower = varname Then
                        ' found is passed ByRef and set by GetVarAssignments, so it is reset
                        ' before each call.
                        found = False
                        tmpcoll = GetVarAssignments(tmptoken, found)
                        If found Then
                            Dim vartoken As TokenBase = tmptoken
                            Dim enumer As IEnumerator = tmpcoll.GetEnumerator
                            Do While enumer.MoveNext
                                tmptoken = CType(enumer.Current, TokenBase)
                                Select Case tmptoken.ID
                                    ' Literal tokens are appended with their raw token text.
                                    Case 100018, 100022, 100016, 100015 'Wert in anführungszeichen,
                                        GetVarContent &= Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                                    Case 8000
                                        'Suche nach Variablen und ersetze die Variable
                                        If Me.SyntaxEditorMain.Document.GetTokenText(tmptoken).ToLower = varname Then
                                            GetVarContent &= GetVarContent(vartoken)
                                        Else
                                            ' Any other ID 8000 token is resolved recursively as a
                                            ' variable in its own right, and its value is appended
                                            ' at this point.
                                            GetVarContent &= GetVarContent(tmptoken)
                                        End If
                                End Select
                            Loop
                            If TypeOf enumer Is IDisposable Then TryCast(enumer, IDisposable).Dispose()
                            Return GetVarContent
                        Else
                            'Keine Zuweisung gefunden, es wird nichts gesetzt.. return ""
                            Return GetVarContent
                        End If
                    End If
            End Select
        Loop
        ' Reached only when no matching earlier token exists, and it returns the empty string set
        ' above.
        Return GetVarContent
    End Function

    ''' <summary>
    ''' Scans forward along the token's line and returns the literal and ID 8000 tokens found after
    ''' an "=". found reports whether an "=" was seen, so True with an empty collection is possible
    ''' when the right side holds only tokens of other IDs.
    ''' </summary>
    Public Function GetVarAssignments(ByVal token As TokenBase, ByRef found As Boolean) As Collection
        On Error Resume Next
        Dim memberoperator_found As Boolean
        Dim tmptoken As TokenBase
        Dim coll As New Collection
        Dim ts As TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(Me.SyntaxEditorMain.Document.Tokens.IndexOf(token.StartOffset))

        found = False
        memberoperator_found = False
        ' Consumes the token itself so the scan starts after it.
        tmptoken = CType(ts.Read, TokenBase)
        Do While Not ts.IsDocumentEnd
            tmptoken = CType(ts.Read, TokenBase)
            Select Case tmptoken.ID
                ' found stays True once set, so every later literal or ID 8000 token on the line
                ' is collected. Tokens of IDs not listed here are skipped without ending the scan.
                Case 31  '=
                    found = True
                Case 35
                    memberoperator_found = True
                ' A line break ends the scan unless an ID 35 token came before it. Each ID 35
                ' token lets one line break pass.
                Case 9000
                    'Zeilenumbruch, nur in Ausnahmefällen zulassen
                    If memberoperator_found Then
                        memberoperator_found = False
                    Else
                        Exit Do
                    End If
                ' A literal before any "=" means the token is not being assigned here, so scanning
                ' stops with found still False.
                Case 100018, 100022, 100016, 100015 'Wert in anführungszeichen,
                    If found Then
                        coll.Add(tmptoken)
                    Else
                        Exit Do
                    End If
                Case 8000
                    If found Then
                        coll.Add(tmptoken)
                    Else
                        Exit Do
                    End If
            End Select
        Loop
        Return coll
    End Function

    ''' <summary>
    ''' Scans forward from the token to the end of the document, not just its line, and returns a
    ''' cRequestInfo built from the first moniker-type token it meets. With none, the "declare"
    ''' request created first is returned unchanged.
    ''' </summary>
    Public Function CreateRequestInfoForDeclare(ByVal token As TokenBase) As cRequestInfo
        On Error Resume Next
        Dim req As New cRequestInfo("declare", "", "")
        Dim ts As TokenStream
        Dim tmptoken As TokenBase
        Dim s As String
        ts = Me.SyntaxEditorMain.Document.GetTokenStream(Me.SyntaxEditorMain.Document.Tokens.IndexOf(token.StartOffset))
        Do While Not ts.IsDocumentEnd
            tmptoken = CType(ts.Read, TokenBase)
            Select Case tmptoken.ID
                Case 8302 'dll gefunden
                    s = Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                    req.Kind = cRequestInfo.specialKind.NONE
                    ' For token text dir\sub\lib.dll: Name is "lib.dll", Typelib is "dir\sub", and
                    ' PID is "Interfaces\sub", the lower-cased last folder name.
                    req.Name = System.IO.Path.GetFileName(s)
                    req.Typelib = System.IO.Path.GetDirectoryName(s)
                    req.PID = "Interfaces\" & System.IO.Path.GetFileName(req.Typelib).ToLower
                    Return req
                Case 8304 '"ldap://"
                    s = Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                    req.Kind = cRequestInfo.specialKind.LDAP
                    req.Name = s
                    req.Typelib = "activeds.tlb"
                    req.PID = s
                    Return req
                Case 8308 '"servicename://"
                    s = Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                    req.Kind = cRequestInfo.specialKind.NONE
                    req.Name = ""
                    req.Typelib = ""
                    req.PID = s
                    Return req
                Case 8306 '"WinNT:"
                    s = Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                    req.Kind = cRequestInfo.specialKind.WINNT
                    req.Name = s
                    req.Typelib = "activeds.tlb"
                    req.PID = s
                    Return req
                Case 8310 '"winmgmts:"
                    Dim s2 As String
                    Dim i As Integer
                    s2 = Me.SyntaxEditorMain.Document.GetTokenText(tmptoken)
                    ' InStrRev gives the 1-based position of the last backslash. For token text
                    ' a\b\C, i is 4, so the namespace is Substring(0,3) = "a\b" and the class is
                    ' Substring(4) = "C". Without a backslash, the whole text is taken as the
                    ' class in root\CIMV2.
                    i = InStrRev(s2, "\")
                    If i = 0 Then
                        req.WMINamespace = "root\CIMV2"
                        req.WMIClass = s2
                    Else
                        req.WMINamespace = s2.Substring(0, i - 1)
                        req.WMIClass = s2.Substring(i)
                    End If
                    req.Kind = cRequestInfo.specialKind.WMI
                    req.PID = "wmi"
                    req.Name = "ISWBemObject"
                    Return req
            End Select
        Loop
        Return req
    End Function

    ''' <summary>
    ''' Finds the WMI class named after "from" in a WQL query. For "select * from Foo where a=1",
    ''' "from" starts at 1-based position 10, Substring(13) trimmed is "Foo where a=1", and the text
    ''' before its first space gives "Foo". A query that passes every check returns with ErrorCode
    ''' NoError.
    ''' </summary>
    Public Function ParseWQL(ByVal wql As String) As cWQLInfo
        On Error Resume Next
        Dim i As Long
        ParseWQL = New cWQLInfo
        ParseWQL.ErrorCode = cWQLInfo.EnumErrors.NoError
        wql = wql.Trim


        If wql.Substring(0, 6).ToLower <> "select" Then
            ParseWQL.ErrorCode = cWQLInfo.EnumErrors.NoSelect
            Return ParseWQL
        End If

        ' The search starts at position 7, just past "select", and is done on lower-cased text, so
        ' keywords match in any case.
        i = InStr(7, wql.ToLower, "from")
        If i = 0 Then
            ParseWQL.ErrorCode = cWQLInfo.EnumErrors.NoFrom
            Return ParseWQL
        End If

        Dim s As String
        ' i is 1-based, so i + 3 is the 0-based index just past the four letters of "from".
        s = wql.Substring(i + 3).Trim
        If s = "" Then
            ParseWQL.ErrorCode = cWQLInfo.EnumErrors.NoWMIClass
            Return ParseWQL
        End If
        i = InStr(s, " ")
        If i > 0 Then
            s = s.Substring(0, i - 1)
        End If
        ParseWQL.WMIClass = s
        If InStr(s, " ") > 0 Then
            ParseWQL.ErrorCode = cWQLInfo.EnumErrors.InvalidWMIClass
            Return ParseWQL
        End If
    End Function

    Public Function ParseLDAP(ByVal rawmoniker As String) As cLDAPInfo
        'ldap:///cn=Users,dc=example,dc=com
        'ldap://server/cn=Users,dc=example,dc=com
        On Error Resume Next
        rawmoniker = rawmoniker.Trim
        Dim pos1, pos2 As Long
        Dim i As New cLDAPInfo
        If rawmoniker.Length < 5 Then
            i.ErrorCode = cLDAPInfo.errorcodes.moniker_incomplete
            Return i
        ElseIf rawmoniker.Length = 5 Then
            'Why ever, ldap: is the correct moniker!
            i.ADSIClass = "namespace"
            Return i
        ElseIf rawmoniker.ToLower.StartsWith("ldap://") = False Then
            i.ErrorCode = cLDAPInfo.errorcodes.url_wrong_prefix
            Return i
        End If

        pos1 = InStr(rawmoniker, "//")
        ' The search starts just past "//", so pos2 is the first slash after the server part. 0
        ' means there is no server segment.
        pos2 = InStr(CInt(pos1 + 2), rawmoniker, "/")
        If pos2 = 0 Then
            'case: ldap://c=de
            i.ADsPath = rawmoniker.Substring(pos1 + 1)
            i.ADSIClass = "container"
            Return i
        Else
            'case ldap://server/c=de
            i.Server = rawmoniker.Substring(pos1 + 1, pos2 - pos1 - 2)
            i.ADsPath = rawmoniker.Substring(pos2)
            i.ADSIClass = "container"
            Return i
        End If
    End Function

    ''' <summary>
    ''' Splits a WMI moniker into attributes, server, namespace, class and key. Its offsets assume
    ''' the moniker text starts with a 9-character prefix. Any runtime error jumps to ERR_TRAP, so
    ''' this is the only parser here that reports catastrophic_failure.
    ''' </summary>
    Public Function ParseWMI(ByVal rawmoniker As String) As cWMIInfo
        On Error GoTo ERR_TRAP

        ' Forward slashes become backslashes, so "//server" and "\\server" forms take the same
        ' path below.
        rawmoniker = Replace(rawmoniker.Trim, "/", "\")
        Dim pos1, pos2, pos3, pos4 As Integer
        Dim i As New cWMIInfo
        ' A moniker that is only the prefix gets the local server "." and the default namespace.
        If rawmoniker.Length = 9 Then
            i.Server = "." : i.WMIClass = "" : i.WMINamespace = "root\CIMV2" : Return i
        End If

        pos1 = 1
        'erkennung ob namespace oder WMIclass (zB !
        pos2 = InStr(rawmoniker, "!")   '{ds://server:23/path/key=value}
        ' Without "!", pos1 becomes 0 and "}" marks the end of the attributes. With "!", pos1 is
        ' 1, which keeps the "!" itself out of the attribute text.
        If pos2 = 0 Then
            pos1 = 0
            pos2 = InStr(rawmoniker, "}")
        End If

        'Parsen ob Attributes vorhanden sind (Zusatzangaben zB {mapped}, bzw werden denke ich zweckentfremded (WMI Class Params zB {ImpersonationLevel=impersonate}
        If pos2 > 0 Then
            ' For winmgmts:{x}!\\srv\root:Cls.K=1, pos2 is 13, and Substring(9,3) gives "{x}".
            ' Non-empty attributes must be wrapped in {} or [].
            i.Attributes = rawmoniker.Substring(9, pos2 - (9 + pos1)).Trim

            If i.Attributes.Length > 0 AndAlso _
              ((i.Attributes.StartsWith("{") And i.Attributes.EndsWith("}")) Or _
             (i.Attributes.StartsWith("[") And i.Attributes.EndsWith("]"))) = False Then
                i.ErrorCode = cWMIInfo.errorcodes.attributes_incomplete
                Return i
            End If

        Else
            pos2 = 9
        End If

        ' Ensures the two characters read at pos2 in the next step exist.
        If rawmoniker.Length < pos2 + 2 Then
            i.ErrorCode = cWMIInfo.errorcodes.url_invalid
            Return i
        End If

        'Parsen ob Server sich ändert
        pos3 = -1
        ' Without a leading "\\", the rest of the text is class and key in root\CIMV2. The key
        ' starts after the first "." or, if there is none, after the first "=".
        If rawmoniker.Substring(pos2, 2) <> "\\" Then
            'Servername wurde nicht geändert bzw. nicht definiert
            i.WMIClass = rawmoniker.Substring(pos2).Trim
            pos3 = InStr(i.WMIClass, ".")
            If pos3 = 0 Then pos3 = InStr(i.WMIClass, "=")
            If pos3 > 0 Then
                i.Key = i.WMIClass.Substring(pos3).Trim
                i.WMIClass = i.WMIClass.Substring(0, pos3 - 1).Trim
            End If
            i.WMINamespace = "root\CIMV2"
            Return i
        Else
            ' In the example, pos4 is 19 and pos3 is 24, giving Server Substring(15,3) = "srv",
            ' namespace Substring(19,4) = "root", and class text "Cls.K=1". That text splits at
            ' "." into class "Cls" and key "K=1".
            pos4 = InStr(pos2 + 3, rawmoniker, "\")
            pos3 = InStr(pos2 + 3, rawmoniker, ":")

            ' With neither a backslash nor a colon after the server name, the whole rest is the
            ' server.
            If pos4 = 0 And pos3 = 0 Then
                i.Server = rawmoniker.Substring(pos2 + 2).Trim
                i.WMINamespace = "root\CIMV2"
                i.WMIClass = ""
                Return i
            End If

            ' Without a colon, everything after the backslash that follows the server is the
            ' namespace, and no class is set.
            If pos3 = 0 Then
                i.Server = rawmoniker.Substring(pos2 + 2, pos4 - pos2 - 3).Trim
                i.WMINamespace = rawmoniker.Substring(pos4)
                i.WMIClass = ""
            Else
                i.Server = rawmoniker.Substring(pos2 + 2, pos4 - pos2 - 3).Trim
                i.WMINamespace = rawmoniker.Substring(pos4, pos3 - pos4 - 1)
                i.WMIClass = rawmoniker.Substring(pos3)
                pos3 = InStr(i.WMIClass, ".")
                If pos3 = 0 Then pos3 = InStr(i.WMIClass, "=")
                If pos3 > 0 Then
                    i.Key = i.WMIClass.Substring(pos3).Trim
                    i.WMIClass = i.WMIClass.Substring(0, pos3 - 1).Trim
                End If
            End If
            Return i
        End If
' Reached only through On Error GoTo, because both branches above return first.
ERR_TRAP:
        i.ErrorCode = cWMIInfo.errorcodes.catastrophic_failure
        Return i
    End Function

    ''' <summary>
    ''' Splits a WinNT moniker into URL and hint. The "WinNT:" prefix check is case-sensitive,
    ''' unlike the LDAP one, and exactly "WinNT:" is returned as the namespace.
    ''' </summary>
    Public Function ParseWinNT(ByVal rawmoniker As String) As cWinNTInfo
        'WinNT:
        '//
        'server/user,group
        On Error Resume Next
        rawmoniker = rawmoniker.Trim
        Dim pos1 As Long
        ParseWinNT = New cWinNTInfo
        If rawmoniker.Length < 6 Then
            ParseWinNT.ErrorCode = cWinNTInfo.errorcodes.moniker_incomplete : Return ParseWinNT
        ElseIf rawmoniker.StartsWith("WinNT:") = False Then
            ParseWinNT.ErrorCode = cWinNTInfo.errorcodes.moniker_case_wrong : Return ParseWinNT
        ElseIf rawmoniker.Length = 6 Then
            'winnt:
            ParseWinNT.ADSIClass = "Namespace"
            Return ParseWinNT
        ElseIf rawmoniker.Length < 9 Then
            ParseWinNT.ErrorCode = cWinNTInfo.errorcodes.url_invalid
            Return ParseWinNT
        ElseIf rawmoniker.Substring(6, 2) <> "//" Then
            ParseWinNT.ErrorCode = cWinNTInfo.errorcodes.url_wrong_prefix
            Return ParseWinNT
        End If
        pos1 = InStr(8, rawmoniker, ",")
        If pos1 > 0 Then
            ParseWinNT.URL = rawmoniker.Substring(8, pos1 - 9)
            ParseWinNT.Hint = rawmoniker.Substring(pos1).Trim
            ParseWinNT.ADSIClass = ParseWinNT.Hint
        Else
            ParseWinNT.Hint = ""
            ParseWinNT.URL = rawmoniker.Substring(8).Trim
            ParseWinNT.ADSIClass = "container"
        End If
    End Function

    ''' <summary>
    ''' Fills _memberlist from the Typelib table, skipping rows whose isevent is set, and shows it
    ''' at the caret, or at offset and length when offset is non-zero.
    ''' </summary>
    Public Sub DoMemberlist(ByRef mydataset As DataSet, _
                                Optional ByVal offset As Long = 0, _
                                        Optional ByVal length As Long = 0, _
                                                Optional ByVal id As String = "", _
                                                        Optional ByVal isConst As Boolean = False)
        On Error Resume Next
        If mydataset Is Nothing Then
            Exit Sub
        End If
        Dim mydatarows() As DataRow

        'Select alle Nicht Ereignisse
        mydatarows = mydataset.Tables("Typelib").Select("isevent is null")
        If mydatarows.Length = 0 Then
            WriteStatus("No Properties or Methods available")
            Exit Sub
        End If

        'neue Memberliste wenn Dataset geändert darf immer auffgebaut werden
        'oder wenn Dataset gleich ist darf trotzdem aufgebaut werden wenn er noch nichts beinhaltet
        If id = "" _
        Or _oldlist <> id Or id = "ISWbemObject" _
        Or _memberlist.Count = 0 Then
            ' The list is rebuilt when id is empty, changes, is "ISWbemObject", or the cached list
            ' is empty. Otherwise the items built for the same id are shown again without reading
            ' the rows.
            _oldlist = id
            Dim mydatarow As DataRow
            _memberlist.ImageList = SyntaxEditor.ReflectionImageList
            _memberlist.Clear()
            ' Sorting is switched on again for each rebuild, because a wbemdisp.tlb constant below
            ' turns it off for the whole list.
            _memberlist.Sorted = True
            For Each mydatarow In mydatarows
                ' FuncType picks the image index and the help prefix. Values not listed here add
                ' no item.
                Select Case mydatarow.Item("FuncType")
                    Case 0
                        'Sub
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 15, IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 1
                        'Function
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 15, IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 2
                        'PropertyGet
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 19, IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 3
                        'PropertySet
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 19, "(Objekt) " & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 4
                        'PropertyGETSET
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 18, "<span style=""color:red"">read-only</span>(Objekt) " & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 5
                        'PropertyGET
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 18, "<span style=""color:red"">read-only</span> " & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 6
                        'PropertySET
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 18, "<span style=""color:red"">write-only</span> " & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                    Case 7
                        'PropertySET
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 18, "<span style=""color:red"">write-only</span>(o) " & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))


                    Case 10
                        'Constant
                        Dim vt As Long
                        Dim c_item As IntelliPromptMemberListItem
                        vt = 0
                        ' A missing ReturnVarType is treated as 12, so only rows with
                        ' ReturnVarType 8 get the quoted form.
                        If mydatarow.Item("ReturnVarType") Is DBNull.Value Then
                            vt = 12
                        Else
                            vt = CLng(mydatarow.Item("ReturnVarType"))
                        End If
                        If vt = 8 Then
                            'embedd defaultvalue in ""
                            c_item = New IntelliPromptMemberListItem("""" & mydatarow.Item("ReturnDefaultValue").ToString & """", 50, mydatarow.Item("Entry").ToString)
                        ElseIf mydatarow.Item("Typelib").ToString.ToLower = "wbemdisp.tlb" Then
                            Dim e As String = mydatarow.Item("Entry").ToString
                            ' Entries longer than 35 characters are cut. A 40-character entry
                            ' shows its first 35 characters plus "...", after the default value.
                            If e.Length > 35 Then e = e.Substring(0, 35) & "..."
                            c_item = New IntelliPromptMemberListItem(mydatarow.Item("ReturnDefaultValue").ToString & " - " & e, 50, mydatarow.Item("Entry").ToString, mydatarow.Item("ReturnDefaultValue").ToString, "")
                            _memberlist.Sorted = False
                        Else
                            c_item = New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 50, "Numeric Value=" & mydatarow.Item("ReturnDefaultValue").ToString)
                            ' The Tag keeps the raw default value, since the label shows only the
                            ' entry name.
                            c_item.Tag = mydatarow.Item("ReturnDefaultValue")
                        End If
                        _memberlist.Add(c_item)

                    Case 11
                        'Internal Variable
                        _memberlist.Add(New IntelliPromptMemberListItem(mydatarow.Item("Entry").ToString, 28, "<span style=""color:red"">internal Variable, </span>" & IntelliPrompt.EscapeMarkupText(mydatarow.Item("Help").ToString)))
                End Select
            Next
        End If
        If _memberlist.Count > 0 Then
            ' The Tag is set each time the list is shown, including when the cached list is
            ' reused.
            _memberlist.Tag = "Object"
            If offset = 0 Then
                _memberlist.Show()
            Else
                _memberlist.Show(offset, length)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up a sub or function description by name, ignoring case. Include entries are checked
    ''' first, then ID 10000 tokens in the current document. Nothing is returned when neither
    ''' matches or cmd is empty.
    ''' </summary>
    Public Function GetFuncDesc(ByVal cmd As String) As DataSet
        Dim lock As Boolean = False
        On Error Resume Next
        If cmd = "" Then Exit Function
        If lock = True Then Exit Function
        lock = True
        'Suche in den Include Dateien und Modulen
        If _includecurrent.ContainsKey(cmd.ToLower) Then
            lock = False
            ' The dictionary value is tab-separated, and only its first field, the include line,
            ' is parsed.
            Return PrototypeMemberInternalInclude((Split(_includecurrent.Item(cmd.ToLower), vbTab))(0))
        End If
        'Suche in Sub und Function Names für Function descriptions
        For Each t As ActiproSoftware.SyntaxEditor.TokenBase In Me.SyntaxEditorMain.Document.Tokens
            Select Case t.ID
                Case 10000 'subFUNCTIONNAME
                    Dim tokentext As String = Me.SyntaxEditorMain.Document.GetTokenText(t).ToLower
                    If tokentext = cmd.ToLower Then
                        lock = False
                        Return PrototypeMemberInternal(t.StartOffset)
                    End If
            End Select
        Next
        lock = False
    End Function

    ''' <summary>
    ''' Verarbeitet eine angegebene Includezeile der Tabelle io.file_subname statt der Tabelle sourceline
    ''' </summary>
    Public Function PrototypeMemberInternalInclude(ByVal zeile As String) As DataSet
        On Error Resume Next
        Dim myConstants As DataTable = Nothing
        Dim pos1 As Integer
        Dim ti As New cTypeLibInfo
        ' This dataset is the function's return value. PackXML at the end is handed ti together
        ' with myConstants from this call.
        PrototypeMemberInternalInclude = _typelibgenerator.CreateNewDatabase(myConstants)
        ' Tabs become spaces so "Sub" or "Function" followed by a tab still matches the prefix
        ' checks.
        zeile = Replace(zeile, vbTab, " ")
        zeile = zeile.Trim
        Dim lcc As String = zeile.ToLower
        pos1 = 0

        With ti
            If lcc.StartsWith("sub ") Then
                .FuncType = 0
                .ReturnVarType = 24
            ElseIf lcc.StartsWith("function ") Then
                .FuncType = 1
                .ReturnVarType = 12
            Else
                'bietet sich nur für function & Sub descriptions an
                Return Nothing
            End If
            'Entry
            pos1 = InStr(lcc, " ")
            ' The prefix check above already guarantees a space, so Entry starts after the first
            ' space.
            If pos1 = 0 Then Return Nothing
            zeile = zeile.Substring(pos1).Trim
            pos1 = InStr(zeile, "(")
            If pos1 = 0 Then
                .Entry = zeile : zeile = ""
                .ArgCount = 0
                .Help = "Included Method"
            Else
                .Entry = zeile.Substring(0, pos1 - 1)
                ' For "Function Foo(ByVal a, b)", Entry is "Foo" and the rest is "ByVal a, b)".
                ' Every ")" in the rest is then removed before splitting at commas.
                zeile = zeile.Substring(pos1) 'Funktionspointer nicht abschneiden
                zeile = Replace(zeile, ")", "").Trim
                If zeile <> "" Then
                    'Funktionsargumente separiert vorhanden
                    Dim arr() As String
                    arr = Split(zeile, ",")
                    Dim arg As String
                    Dim varg As String
                    Dim t As cTypeLibArgInfo
                    For Each arg In arr
                        arg = arg.Trim
                        t = New cTypeLibArgInfo
                        t.VarType = 12
                        varg = ""
                        ' Substring(6) skips the five letters of ByVal or ByRef plus one character
                        ' after them. "ByVal a" gives name "a" with isByVal True, and a bare "b"
                        ' is treated as ByRef.
                        If arg.ToLower.StartsWith("byval") Then
                            varg = arg.Substring(6).Trim
                            t.isByVal = True
                        ElseIf arg.ToLower.StartsWith("byref") Then
                            varg = arg.Substring(6).Trim
                            t.isByVal = False
                        Else
                            varg = arg.Trim
                            t.isByVal = False '("ByRef")
                        End If
                        t.Name = varg
                        .Arguments.Add(t)
                    Next
                    .ArgCount = .Arguments.Count
                    .Help = "Included Method"
                Else
                    .ArgCount = 0
                    .Help = "Included Method"
                End If
            End If
        End With
        ' Each argument was given VarType 12, and ArgCount equals the number of comma-separated
        ' parts.
        _typelibgenerator.PackXML(myConstants, ti)
    End Function

#End Region

End Class
