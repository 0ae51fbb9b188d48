' Resolves a chain of identifier tokens in a syntax-highlighted script document back to the
' objects it is built on. ParseFromPosition collects the chain with ParseForward or
' ParseBackwards, while ParseFromObject starts from a named variable. Both then repeatedly replace
' the chain's first token with the expression it stands for. FindVariable walks backward to the
' matching assignment, With block, For Each or declaration, and AddObjectVariable or
' AddObjectFromPosition read that expression forward and splice its tokens in. Method calls are
' followed into the method body, where GetArgs and GetMethodArguments fill the shared funcargs
' list that GetTokenTextAsStringResolved later reads next to GetVarContent's string-content
' resolution.
Imports System.Runtime.CompilerServices

Imports ActiproSoftware.SyntaxEditor

Namespace Components.EditorVBS
    <DoNotObfuscate()> _
    Friend Class cVBScriptParse
        <DoNotObfuscate()> _
        Enum EnumVarType
            VAR_REGULAR = 1
            VAR_ENUMERATOR = 2
            VAR_WITH = 3
            VAR_DECLARE = 4
        End Enum

        ''' <summary>
        ''' Maps lowercased parameter names of the method last followed by ParseFromPosition to the
        ''' argument token collections of the call being resolved, or to an empty string where the
        ''' call passed fewer arguments. GetTokenTextAsStringResolved looks parameters up here, so
        ''' it only has entries after such a resolution.
        ''' </summary>
        Dim funcargs As SortedList

        ''' <summary>
        ''' Every token text in this class is read through Editor1.Document, even where the tokens
        ''' come from a document passed in as an argument, so this must be set before any parse
        ''' method runs.
        ''' </summary>
        Public Editor1 As SyntaxEditor = Nothing

        ''' <summary>
        ''' Reads forward from the stream's position and collects the ID 50, 1 and 8000 tokens that
        ''' lie outside any 40/41 nesting, returning at the first stop token. Reaching the document
        ''' end returns whatever was collected so far, possibly an empty collection.
        ''' </summary>
        Public Function ParseForward(ByVal tokenstream As TokenStream) As Collection
            Dim inparam As Boolean = False
            Dim d As TokenBase
            Dim coll As New Collection
            ' Nesting depth from 40/41 tokens; tokens inside it are arguments rather than part of
            ' the chain, so they are not collected.
            Dim inParamBracket As Integer = 0

            Do Until tokenstream.IsDocumentEnd
                d = tokenstream.Read
                Select Case d.ID
                    Case 9000
                        If inparam Then
                            inparam = False
                        Else
                            'return on line end and if not on multiline
                            Return coll
                        End If
                    ' A 35 token lets the parse run past the next 9000 token instead of returning
                    ' there.
                    Case 35
                        'remember that we are in multiline
                        inparam = True
                    Case 31
                        Return coll
                    Case 40
                        inParamBracket += 1
                    Case 41
                        inParamBracket -= 1
                    ' Only depth-0 tokens belong to the chain.
                    Case 50, 1, 8000
                        If inParamBracket = 0 Then
                            coll.Add(d)
                        End If
                    Case 30
                        If inParamBracket = 0 Then
                            ' A 30 token before anything was collected is passed over, so leading
                            ' ones don't end the parse.
                            If coll.Count > 0 Then
                                Return coll
                            End If
                        End If
                    Case 32
                        If inParamBracket = 0 Then
                            Return coll
                        End If
                    ' A 33 token is kept only when it comes first, so a chain beginning with it
                    ' can later be resolved from the enclosing With through ParseFromPosition.
                    Case 33
                        If inParamBracket = 0 Then
                            If coll.Count = 0 Then
                                coll.Add(d)
                            End If
                        End If

                End Select
            Loop
            Return coll
        End Function

        ''' <summary>
        ''' Reads backward from the stream's position and builds the chain in source order by
        ''' inserting at the front. An identifier is only taken when a 33 token was just passed
        ''' (InsertRequired), so an identifier with no 33 after it is left out: reading a 33 b 33 c
        ''' backward from c yields [a, b]. Two 33 tokens in a row end the walk. The Collection is
        ''' returned typed as Object, which ParseFromPosition casts back.
        ''' </summary>
        Public Function ParseBackwards(ByVal tokenstream As TokenStream)
            Dim tokenToAdd As TokenBase = Nothing
            Dim lastcomma As Boolean = False
            ' Reading backward, 41 raises and 40 lowers this depth, so it is positive while the
            ' walk is inside an argument list it entered from its end.
            Dim inParamBracket As Long = 0
            Dim InsertRequired As Boolean = False
            Dim RetVal As Object
            Dim ColObj As New Collection

            RetVal = ColObj
            While tokenstream.Position <> 0
                Dim CurToken As TokenBase = CType(tokenstream.ReadReverse, TokenBase)

                ' A negative position after ReadReverse ends the walk before the token is
                ' examined.
                If tokenstream.Position < 0 Then
                    Exit While
                End If
                Select Case CurToken.ID
                    Case 100022
                    ' A 9000 token ends the walk unless the nearest earlier token, skipping 12000
                    ' and 120001 tokens, is a 35; in that case the walk continues past it.
                    Case 9000
                        lastcomma = False
                        Do
                            If tokenstream.Position >= 1 Then
                                CurToken = CType(tokenstream.ReadReverse, TokenBase)
                                If tokenstream.Position = 0 Then
                                    Exit Do
                                End If
                                Select Case CurToken.ID
                                    Case 12000, 120001
                                        'continue
                                    Case 35
                                        lastcomma = True
                                        Exit Do
                                    Case Else
                                        Exit Do
                                End Select
                            Else
                                Exit Do
                            End If
                        Loop
                        If lastcomma Then
                            Continue While
                        Else
                            Exit While
                        End If
                    ' A 31 or 32 token outside nesting ends the walk, so nothing before it joins
                    ' the chain.
                    Case 31
                        If inParamBracket = 0 Then
                            Exit While
                        End If
                    Case 40
                        inParamBracket -= 1
                    Case 41
                        inParamBracket += 1
                    Case 50, 24
                        If inParamBracket = 0 Then
                            If InsertRequired Then
                                ColObj.Add(CurToken, , 1)
                                InsertRequired = False
                            End If
                        End If
                    Case 1, 8010
                        If inParamBracket = 0 Then
                            If InsertRequired Then
                                ColObj.Add(CurToken, , 1)
                                InsertRequired = False
                            End If
                        End If
                    Case 8000, 8020
                        If inParamBracket = 0 Then
                            If InsertRequired Then
                                ColObj.Add(CurToken, , 1)
                                InsertRequired = False
                            End If
                        End If
                    ' A 30 token stops the walk once at least one token is collected and no 33 is
                    ' waiting for its identifier; before that it is passed over.
                    Case 30
                        If (InsertRequired = False And ColObj.Count > 0 And inParamBracket = 0) Then
                            'return immediately
                            Exit While
                        End If
                    Case 32
                        If inParamBracket = 0 Then
                            Exit While
                        End If
                    Case 33
                        If inParamBracket = 0 Then
                            If InsertRequired Then
                                InsertRequired = False
                                Exit While
                            Else
                                InsertRequired = True
                                tokenToAdd = CurToken
                            End If
                        End If
                End Select

            End While
            ' A 33 still pending here had no identifier in front of it, so the 33 token itself
            ' goes first and ParseFromPosition resolves the chain from the nearest With.
            If inParamBracket = 0 Then
                If InsertRequired Then
                    ColObj.Add(tokenToAdd, , 1)
                End If
            End If
            RetVal = ColObj
            Return RetVal
        End Function
        ''' <summary>
        ''' Builds the chain at startOffset, forward or backward, and then loops, resolving element
        ''' 1 until it is a token that cannot be resolved further. Each successful step replaces
        ''' element 1 with the tokens it stands for: if x was assigned the chain a, b, then [x,
        ''' Name] becomes [a, b, Name] and resolution continues with a. Failures set ErrorCode and
        ''' ErrorData and leave the partly resolved chain in Data.
        ''' </summary>
        Public Function ParseFromPosition(ByVal document As Document, ByVal startOffset As Long, Optional ByVal lookForward As Boolean = False) As cParsePositionInfo
            Dim vtyp As EnumVarType
            Dim result As New cParsePositionInfo
            Dim strSearchText As String
            Dim tok As TokenBase
            Dim tokenstream As TokenStream
            Dim varname As String = ""

            'Start full object from starting point
            tokenstream = document.GetTokenStream(document.Tokens.IndexOf(CInt(startOffset)))
            If lookForward Then
                result.Data = ParseForward(tokenstream)
            Else
                result.Data = CType(ParseBackwards(tokenstream), Collection)
            End If

            ' An empty chain is returned as is, with nothing to resolve.
            If result.Data.Count = 0 Then
                Return result
            End If
            strSearchText = ""
            'now follow up all objects
            Do Until result.Data.Count = 0
                tok = CType(result.Data.Item(1), TokenBase)

                Select Case tok.ID
                    ' A 753008 token sets the scope for the next method lookup: its lowercased
                    ' text is kept in strSearchText and the token dropped, unless it is the only
                    ' element left. The text regexp ends resolution with the search text cleared.
                    Case 753008
                        strSearchText = Editor1.Document.GetTokenText(tok).ToLower
                        If strSearchText.ToLower = "regexp" Then
                            strSearchText = ""
                            Exit Do
                        Else
                            If result.Data.Count > 1 Then
                                result.Data.Remove(1)
                            Else
                                Exit Do
                            End If
                        End If

                    ' Element 1 being a 33 means the chain starts inside a With block.
                    ' FindVariable with an empty name walks back to the nearest
                    ' VariableAssignmentWith token, and AddObjectFromPosition replaces the 33 with
                    ' the expression read from there; no such token sets no_with_block.
                    Case 33
                        'go backwards until starting position of with statement
                        tokenstream = FindVariable("", document, document.Tokens.IndexOf(tok.StartOffset), vtyp)
                        If tokenstream Is Nothing Then
                            result.ErrorCode = cParsePositionInfo.errorcodes.no_with_block
                            Exit Do
                        Else
                            If tokenstream.Position > 0 Then
                                tokenstream.ReadReverse()
                            End If
                            AddObjectFromPosition(tokenstream, result.Data)
                        End If
                    ' A call is resolved through the method's body. A 50 token only counts after a
                    ' 753008 scope was seen. The document is scanned for the first 10000 token
                    ' whose text equals varname while the last 753007 token's text equals
                    ' strSearchText; a 753002 token clears that text, so a 24 token with no scope
                    ' only matches 10000 tokens outside such blocks.
                    Case 24, 50
                        If Not (tok.ID = 50 And strSearchText = "") Then
                            Dim inmethodname As Boolean = False
                            Dim newTok As TokenBase = Nothing
                            Dim pt As TokenBase = Nothing
                            Dim args1 As Collection
                            args1 = GetArgs(tok)
                            Dim textval As String = ""
                            Dim textval2 As String
                            varname = Editor1.Document.GetTokenText(tok).ToLower

                            For Each pt In document.Tokens
                                Select Case pt.ID
                                    Case 753007
                                        textval = Editor1.Document.GetTokenText(pt)
                                    Case 753002
                                        textval = ""
                                    Case 10000
                                        If textval.ToLower = strSearchText.ToLower Then
                                            textval2 = Editor1.Document.GetTokenText(pt)
                                            If varname = textval2 Then
                                                newTok = pt
                                                inmethodname = True
                                                Exit For
                                            End If
                                        End If
                                End Select
                            Next

                            ' With the method found, its parameters are mapped to this call's
                            ' arguments in funcargs. The scan then runs forward to the first ID 23
                            ' token after the method name, and FindVariable walks back from there
                            ' for an assignment to the method's own name; only a VAR_REGULAR hit
                            ' is used, replacing element 1 with the assigned chain.
                            If inmethodname Then
                                'look for assignment of variables in the method to determine the parent procedure
                                If args1.Count > 0 Then
                                    funcargs = GetMethodArguments(newTok, args1)
                                Else
                                    funcargs = New SortedList
                                End If
                                inmethodname = False
                                tokenstream = document.GetTokenStream(newTok)
                                ' No ID 23 token before the document end stops the resolution.
                                Do Until tokenstream.IsDocumentEnd
                                    pt = tokenstream.Read
                                    If pt.ID = 23 Then
                                        inmethodname = True
                                        newTok = pt
                                        Exit Do
                                    End If
                                Loop
                                If inmethodname Then
                                    tokenstream = FindVariable(varname, document, document.Tokens.IndexOf(newTok.StartOffset), vtyp)

                                    If Not (tokenstream Is Nothing) Then
                                        Select Case vtyp
                                            Case EnumVarType.VAR_REGULAR
                                                tokenstream.Read()
                                                If Not AddObjectVariable(tokenstream, result.Data) Then
                                                    result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                                                    result.ErrorData = varname
                                                    Return result
                                                End If
                                        End Select
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                    ' A plain variable: FindVariable reports which kind of declaration introduces
                    ' it, and the matching branch splices in what it stands for. A missing
                    ' declaration sets no_parent with the variable name in ErrorData.
                    Case 8000
                        varname = Editor1.Document.GetTokenText(tok).ToLower

                        tokenstream = FindVariable(varname, document, document.Tokens.IndexOf(tok.StartOffset), vtyp)

                        If tokenstream Is Nothing Then
                            result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                            result.ErrorData = varname
                            Exit Do
                        Else
                            Select Case vtyp
                                Case EnumVarType.VAR_REGULAR
                                    ' Read steps past the variable token so AddObjectVariable
                                    ' starts scanning after it.
                                    tokenstream.Read()
                                    If Not AddObjectVariable(tokenstream, result.Data) Then
                                        result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                                        result.ErrorData = varname
                                        Return result
                                    End If
                                ' For the enumerator and With kinds the stream is moved back one
                                ' token before AddObjectFromPosition reads forward; only the
                                ' enumerator kind appends the Nothing marker.
                                Case EnumVarType.VAR_ENUMERATOR
                                    tokenstream.ReadReverse()
                                    AddObjectFromPosition(tokenstream, result.Data, True)
                                Case EnumVarType.VAR_WITH
                                    tokenstream.ReadReverse()
                                    AddObjectFromPosition(tokenstream, result.Data)
                                ' VAR_DECLARE ends resolution at once, with the declaring token
                                ' from the stream in place of the variable and the rest of the
                                ' chain kept.
                                Case EnumVarType.VAR_DECLARE
                                    'remove the first identifier and replace it by the var
                                    result.Data.Remove(1)
                                    result.Data.Add(tokenstream.Peek, , 1)
                                    Return result
                            End Select
                        End If
                    Case Else
                        Exit Do
                End Select
            Loop
            Return result
        End Function
        ''' <summary>
        ''' Runs the same resolution loop as ParseFromPosition, but starts from the variable varname
        ''' visible at the character offset startoffset instead of a parsed chain, and has no
        ''' method-call or 753008 handling. Here VAR_DECLARE clears the whole chain and keeps only
        ''' the declaring token, where ParseFromPosition replaces element 1 only.
        ''' </summary>
        Public Function ParseFromObject(ByVal document As Document, ByVal varname As String, ByVal startoffset As Integer) As cParsePositionInfo

            Dim result As New cParsePositionInfo
            Dim result2 As cParsePositionInfo = Nothing
            Dim tok As TokenBase
            Dim tokenstream As TokenStream
            Dim vtyp As EnumVarType

            'Start with parsing just the selected object and continue to start position if declared with VBScript assignment
            result.Data = New Collection

            tokenstream = FindVariable(varname, document, document.Tokens.IndexOf(startoffset), vtyp)

            If tokenstream Is Nothing Then
                result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                result.ErrorData = varname
                Return result2
            Else
                Select Case vtyp
                    Case EnumVarType.VAR_REGULAR
                        tokenstream.Read()
                        If Not AddObjectVariable(tokenstream, result.Data) Then
                            result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                            result.ErrorData = varname

                            Return result
                        End If
                    Case EnumVarType.VAR_ENUMERATOR
                        tokenstream.ReadReverse()
                        AddObjectFromPosition(tokenstream, result.Data, True)
                    Case EnumVarType.VAR_WITH
                        tokenstream.ReadReverse()
                        AddObjectFromPosition(tokenstream, result.Data)
                    Case EnumVarType.VAR_DECLARE
                        result.Data.Clear()
                        result.Data.Add(tokenstream.Peek)
                        Return result
                End Select

                ' Data starts empty, so this loop only runs when the first lookup spliced tokens
                ' in.
                Do Until result.Data.Count = 0
                    tok = CType(result.Data.Item(1), TokenBase)

                    Select Case tok.ID
                        Case 33
                            'go backwards until starting position of with statement
                            tokenstream = FindVariable("", document, document.Tokens.IndexOf(tok.StartOffset), vtyp)
                            If tokenstream Is Nothing Then
                                result.ErrorCode = cParsePositionInfo.errorcodes.no_with_block
                                Exit Do
                            Else
                                If tokenstream.Position > 0 Then
                                    tokenstream.ReadReverse()
                                End If
                                AddObjectFromPosition(tokenstream, result.Data)
                            End If
                        Case 8000
                            varname = Editor1.Document.GetTokenText(tok).ToLower

                            tokenstream = FindVariable(varname, document, document.Tokens.IndexOf(tok.StartOffset), vtyp)

                            If tokenstream Is Nothing Then
                                result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                                result.ErrorData = varname
                                Exit Do
                            Else
                                Select Case vtyp
                                    Case EnumVarType.VAR_REGULAR
                                        tokenstream.Read()
                                        If Not AddObjectVariable(tokenstream, result.Data) Then
                                            result.ErrorCode = cParsePositionInfo.errorcodes.no_parent
                                            result.ErrorData = varname
                                            Return result
                                        End If
                                    Case EnumVarType.VAR_ENUMERATOR
                                        tokenstream.ReadReverse()
                                        AddObjectFromPosition(tokenstream, result.Data, True)
                                    Case EnumVarType.VAR_WITH
                                        tokenstream.ReadReverse()
                                        AddObjectFromPosition(tokenstream, result.Data)
                                    Case EnumVarType.VAR_DECLARE
                                        result.Data.Clear()
                                        result.Data.Add(tokenstream.Peek)
                                        Return result

                                End Select
                            End If
                        Case Else
                            Exit Do
                    End Select
                Loop
                Return result
            End If

            Return result2

        End Function

        ''' <summary>
        ''' Reads forward and reports whether an 8000, 1 or 50 token follows a 31 token, stepping
        ''' the stream back one token when it does. 30 tokens are skipped and a 35 excuses one
        ''' following 9000. Any other ID, an unexcused 9000, or an identifier before the 31 stops
        ''' with False. The stream is ByRef and stays where the scan ended.
        ''' </summary>
        Function MoveToAssignment(ByRef tokenstream As TokenStream) As Boolean
            Dim inparamlist As Boolean = False
            Dim inpat As Boolean = False
            Dim assignfound As Boolean = False

            While tokenstream.Position <> 0
                Dim tok As TokenBase = CType(tokenstream.Read, TokenBase)
                If tokenstream.IsDocumentEnd Then Exit While

                Select Case tok.ID
                    Case 30
                    Case 35
                        inpat = True
                    Case 31
                        inparamlist = True
                    Case 8000, 1, 50
                        If inparamlist Then
                            'jump back
                            tokenstream.ReadReverse()
                            assignfound = True
                            Exit While
                        Else
                            Exit While
                        End If

                    Case 9000
                        If inpat Then
                            inpat = False
                        Else
                            Exit While
                        End If
                    Case Else
                        Exit While
                End Select
            End While
            Return assignfound
        End Function
        ''' <summary>
        ''' Given a stream just past a variable token, looks for a 31 token and then has
        ''' AddObjectFromPosition replace result's element 1 with the chain that follows. 30, 345011
        ''' and 56778 tokens are skipped, and a 35 excuses one following 9000. A chain token before
        ''' any 31, an unexcused 9000, or any unlisted ID returns False without touching result; the
        ''' unlisted-ID case first steps the stream back one token.
        ''' </summary>
        Function AddObjectVariable(ByRef tokenstream As TokenStream, ByRef result As Collection) As Boolean
            Dim inparamlist As Boolean = False
            Dim inpat As Boolean = False
            Dim assignfound As Boolean = False

            Do
                If tokenstream.Position = 0 Then Return assignfound
                Dim tok As TokenBase = CType(tokenstream.Read, TokenBase)
                If tokenstream.IsDocumentEnd Then Return assignfound

                Select Case tok.ID
                    Case 30
                    Case 35
                        inpat = True
                    Case 345011, 56778
                    Case 31
                        inparamlist = True
                    Case 8000, 1, 50, 8010, 8020, 753008, 24
                        If inparamlist Then
                            'jump back
                            tokenstream.ReadReverse()
                            Exit Do
                        Else
                            Return assignfound
                        End If

                    Case 9000
                        If inpat Then
                            inpat = False
                        Else
                            Return assignfound
                        End If
                    ' After a 31 a 33 can open the right side too; AddObjectFromPosition then
                    ' keeps it as a leading 33. Before a 31 it is passed over.
                    Case 33
                        If inparamlist Then
                            'jump back
                            tokenstream.ReadReverse()
                            Exit Do
                        End If
                    Case Else
                        tokenstream.ReadReverse()
                        Return assignfound
                End Select
            Loop

            assignfound = AddObjectFromPosition(tokenstream, result)
            Return assignfound

        End Function
        ''' <summary>
        ''' Removes result's element 1, the token being resolved, and inserts the chain read forward
        ''' in its place, ahead of the remaining elements. Chain tokens outside 40/41 nesting must
        ''' alternate with 33 tokens: paramstartdot is True while an identifier is expected. Two
        ''' identifiers without a 33 between them return False, keeping what was inserted. A 33
        ''' while an identifier is expected ends the chain, unless nothing is inserted yet; that
        ''' leading 33 is stored. Example: result [x, Name] and stream a 33 b, then 9000, give [a,
        ''' b, Name] and True. Unlisted IDs are passed over.
        ''' </summary>
        Public Function AddObjectFromPosition(ByRef tokenstream As TokenStream, ByRef result As Collection, Optional ByVal isEnum As Boolean = False) As Boolean
            Dim inds As Boolean = False
            Dim paramstartdot As Boolean = True
            Dim tokm As TokenBase
            Dim index As Long = 0
            Dim inparamlist As Long = 0
            Dim RetVal As Boolean

            RetVal = False

            If result.Count > 0 Then
                result.Remove(1)
            End If
            Do
                ' Position -1 and the document end both return False, even when tokens were
                ' already inserted.
                If tokenstream.Position = -1 Then
                    Return RetVal
                End If
                tokm = tokenstream.Read
                If tokenstream.IsDocumentEnd Then Return RetVal

                Select Case tokm.ID
                    Case 35
                        inds = True
                    Case 9000
                        If inds Then
                            inds = False
                        Else
                            Exit Do
                        End If
                    Case 40
                        inparamlist = inparamlist - 1

                    Case 41
                        inparamlist = inparamlist + 1

                    Case 50, 24
                        If inparamlist = 0 Then
                            If paramstartdot = False Then Return RetVal
                            index = index + 1
                            result.Add(tokm, , index)
                            paramstartdot = False
                        End If
                    Case 1, 8010, 753008
                        If inparamlist = 0 Then
                            If paramstartdot = False Then Return RetVal
                            index = index + 1
                            result.Add(tokm, , index)
                            paramstartdot = False
                        End If
                    Case 8000
                        If inparamlist = 0 Then
                            If paramstartdot = False Then Return RetVal

                            index = index + 1
                            result.Add(tokm, , index)
                            paramstartdot = False

                        End If
                    Case 30
                    Case 33
                        If inparamlist = 0 Then
                            If paramstartdot Then
                                If index = 0 Then
                                    index = index + 1
                                    result.Add(tokm, , index)
                                Else
                                    paramstartdot = False
                                    Exit Do
                                End If
                            Else
                                paramstartdot = True
                            End If
                        End If

                End Select

            Loop
            ' For a For Each source a Nothing element follows the inserted chain as a marker, so
            ' code reading Data must allow for a Nothing entry.
            If isEnum Then
                index = index + 1
                result.Add(Nothing, , index)
            End If
            ' True when at least one token was inserted, for chains ended by an unexcused 9000 or
            ' a 33.
            RetVal = index > 0
            Return RetVal

        End Function
        ''' <summary>
        ''' Walks backward from the candidate token, skipping 30 tokens. It counts as a real
        ''' assignment when a 9000 comes first or the walk reaches position 1, or when the first
        ''' other token's key is settoken in any case; any other key returns False.
        ''' </summary>
        Function isRealAssignment(ByRef tokenstream As TokenStream) As Boolean

            While tokenstream.Position > 1
                Dim tok As TokenBase = CType(tokenstream.ReadReverse, TokenBase)
                Select Case tok.ID
                    Case 30
                    Case 9000
                        'return if a breakline before an assignment has been found
                        Return True

                    Case Else
                        If tok.Key.ToLower = "settoken" Then
                            Return True
                        Else
                            Return False
                        End If
                End Select
            End While
            Return True
        End Function
        ''' <summary>
        ''' Walks backward from the token index startOffset to what gives varname its value and
        ''' returns the stream positioned there, with typ telling the kind; Nothing means no match.
        ''' Candidate text is lowercased before most comparisons, so varname must be lowercase to
        ''' match, and an empty varname looks for the nearest With instead of a variable. The Arg
        ''' branch can replace varname and keep walking from an earlier call site.
        ''' </summary>
        Function FindVariable(ByVal varname As String, ByVal document As Document, ByVal startOffset As Long, ByRef typ As EnumVarType) As TokenStream

            Dim CurrentToken As TokenBase
            Dim tokenstream As TokenStream = document.GetTokenStream(CInt(startOffset))
            Dim strSearchText As String = ""
            Dim brackets As Long = 0
            Dim inpat As Boolean = False
            Dim curlyBrackets As Long = 0

            FindVariable = Nothing


            If startOffset >= 1 AndAlso tokenstream.Position >= 1 Then

                ' Tokens between the start and the nearest earlier 9000 are never candidates; with
                ' no 9000 before position 1 the function returns Nothing.
                Do
                    CurrentToken = CType(tokenstream.ReadReverse, TokenBase)
                    If CurrentToken.ID = 9000 Then
                        Exit Do
                    End If
                    If tokenstream.Position < 1 Then Exit Function

                Loop
                ' Reading backward, 21 and 23 raise and 20 and 22 lower brackets, 100101 and
                ' 100100 do the same for curlyBrackets, and 8000, 1 and 24 tokens are only
                ' candidates while brackets is 0 or below.
                Do
                    If tokenstream.Position = 0 Then
                        Exit Do
                    End If
                    CurrentToken = CType(tokenstream.ReadReverse, TokenBase)
                    Select Case CurrentToken.ID
                        Case 100100
                            curlyBrackets -= 1
                        Case 100101
                            curlyBrackets += 1
                        Case 20, 22
                            brackets -= 1
                        Case 21, 23
                            brackets += 1
                        Case 8000, 1, 24
                            If brackets <= 0 Then
                                strSearchText = Editor1.Document.GetTokenText(CurrentToken).ToLower

                                ' Assignment-like keys, or any token of a language whose key
                                ' starts with jscript, match when their text equals varname;
                                ' outside jscript the match must also pass isRealAssignment.
                                If CurrentToken.Key = "VariableAssignmentObject" Or CurrentToken.Key = "VariableAssignmentGeneral" Or CurrentToken.Key = "SubNameObjectLive" Or CurrentToken.Language.Key.ToLower.StartsWith("jscript") Then

                                    If strSearchText = varname Then
                                        If CurrentToken.Language.Key.ToLower.StartsWith("jscript") Then
                                            'for javascript isRealAssignment is not tested, as the jscript parser matches every
                                            'function() successfully as an object assignment
                                            FindVariable = tokenstream
                                            typ = EnumVarType.VAR_REGULAR
                                            Exit Do
                                        Else
                                            If isRealAssignment(document.GetTokenStream(CurrentToken)) Then
                                                FindVariable = tokenstream
                                                typ = EnumVarType.VAR_REGULAR
                                                Exit Do
                                            End If
                                        End If
                                    End If
                                ElseIf CurrentToken.Key = "VariableAssignmentDeclare" Then
                                    ' A declaration returns at once with the stream still at the
                                    ' declaring token, which callers take with Peek.
                                    If strSearchText = varname Then
                                        typ = EnumVarType.VAR_DECLARE
                                        Return tokenstream
                                    End If

                                ElseIf CurrentToken.Key = "VariableAssignmentWith" Or CurrentToken.Key = "ObjectToken" Then
                                    ' With an empty varname only a VariableAssignmentWith at curly
                                    ' depth 0 stops the walk; ObjectToken tokens and nested With
                                    ' tokens are passed over, and both keys are ignored for a
                                    ' named variable.
                                    If "" = varname Then
                                        If curlyBrackets = 0 And CurrentToken.Key = "VariableAssignmentWith" Then
                                            'return only the with statement to be parsed with ParseBackwards
                                            FindVariable = tokenstream
                                            typ = EnumVarType.VAR_WITH
                                            Exit Do
                                        End If
                                    End If
                                ElseIf CurrentToken.Key = "VariableAssignmentArg" Then
                                    ' A parameter: its position is counted by the 34 tokens
                                    ' between it and the function's 10000 name token, then a call
                                    ' of that function earlier in the document gives the variable
                                    ' passed at that position, and the walk continues with it.
                                    ' Example: for the second parameter args ends at 2; scanning
                                    ' the call forward, the first-level 34 drops it to 1 and the
                                    ' next 8000 token's text becomes varname. An ID 1 token there
                                    ' returns the stream as VAR_WITH instead.
                                    If Editor1.Document.GetTokenText(CurrentToken).ToLower = varname.ToLower Then
                                        'get the parameters position
                                        Dim args As Integer = 1
                                        Dim newinpat As Boolean = False
                                        Dim strFunctionName As String = ""
                                        ' Reading backward, a 9000 is excused when a 35 comes
                                        ' before the next 9000; a second unexcused 9000 returns
                                        ' Nothing.
                                        Do Until tokenstream.Position < 1
                                            CurrentToken = CType(tokenstream.ReadReverse, TokenBase)
                                            Select Case CurrentToken.ID
                                                Case 34
                                                    args += 1
                                                Case 9000
                                                    If newinpat Then
                                                        Exit Function
                                                    Else
                                                        newinpat = True
                                                    End If
                                                Case 35
                                                    newinpat = False
                                                Case 10000
                                                    strFunctionName = Editor1.Document.GetTokenText(CurrentToken)
                                                    Exit Do
                                                Case 24
                                                    Exit Do
                                            End Select
                                        Loop
                                        'now args is the position of the argument and strFunctionName contains the function
                                        If CurrentToken.ID <> 24 Then
                                            If strFunctionName = "" Then Exit Do
                                            'find the function with name strFunctionName in up direction
                                            Dim inextfunction As Boolean = False
                                            ' The call is the nearest earlier 24 token whose text
                                            ' matches the function name case-insensitively; none
                                            ' means the search ends with Nothing.
                                            While tokenstream.Position >= 1
                                                CurrentToken = CType(tokenstream.ReadReverse, TokenBase)

                                                If CurrentToken.ID = 24 Then
                                                    If strFunctionName.ToLower = Editor1.Document.GetTokenText(CurrentToken).ToLower Then
                                                        inextfunction = True
                                                        Exit While
                                                    End If
                                                End If
                                            End While
                                            If Not inextfunction Then
                                                'no function on the upper level was found, variable is from this function
                                                Exit Do
                                            End If

                                            'find argument with same position and continue in upper function
                                            Dim numstartparams As Integer = 0
                                            Dim foundvar As Boolean = False

                                            newinpat = False
                                            ' numstartparams tracks 40/41 depth inside the call,
                                            ' so only 34 tokens at its first level count args
                                            ' down; the depth test on 8000 and 1 tokens uses the
                                            ' outer brackets count. An unexcused 9000 returns
                                            ' Nothing.
                                            Do Until tokenstream.IsDocumentEnd
                                                CurrentToken = CType(tokenstream.Read, TokenBase)
                                                If CurrentToken.ID = 40 Then ' bracket on level 0
                                                    numstartparams += 1
                                                ElseIf CurrentToken.ID = 41 Then
                                                    numstartparams -= 1
                                                ElseIf CurrentToken.ID = 34 Then ' comma on level 0 and only first parameter position number
                                                    If numstartparams < 2 Then
                                                        args -= 1
                                                    End If
                                                ElseIf CurrentToken.ID = 35 Then
                                                    newinpat = True
                                                ElseIf CurrentToken.ID = 9000 Then
                                                    If newinpat Then
                                                        newinpat = False
                                                    Else
                                                        Exit Function
                                                    End If
                                                ElseIf CurrentToken.ID = 8000 Then
                                                    If brackets < 2 And args = 1 Then
                                                        varname = Editor1.Document.GetTokenText(CurrentToken).ToLower
                                                        foundvar = True
                                                        Exit Do
                                                    End If
                                                ElseIf CurrentToken.ID = 1 Then
                                                    If brackets < 2 And args = 1 Then
                                                        FindVariable = tokenstream
                                                        typ = EnumVarType.VAR_WITH
                                                        Exit Function
                                                    End If
                                                End If
                                            Loop

                                            ' The outer walk resumes backward from the argument
                                            ' with the new varname, so that variable's own
                                            ' assignment is found next.
                                            If Not foundvar Then
                                                Exit Do
                                            End If

                                        End If
                                    End If
                                ElseIf CurrentToken.Key = "VariableAssignmentForeach" Then
                                    ' For a For Each match the scan turns forward: 30 and 56778
                                    ' tokens are skipped, an 8010 token must read in, and the
                                    ' first 8000 or 1 token ends the search, giving VAR_ENUMERATOR
                                    ' only if its key is VariableAssignmentForEachIn or
                                    ' ObjectToken. Any other ID returns Nothing.
                                    If strSearchText = varname Then
                                        Dim ipos As Integer
                                        'find right position and not the foreach statement itself
                                        Do
                                            ' Switching from backward to forward reading can
                                            ' return the token just read again; comparing start
                                            ' offsets skips that repeat.
                                            ipos = CurrentToken.StartOffset
                                            CurrentToken = CType(tokenstream.Read, TokenBase)
                                            If ipos = CurrentToken.StartOffset Then
                                                CurrentToken = CType(tokenstream.Read, TokenBase)
                                            End If
                                            If tokenstream.IsDocumentEnd Then Exit Function
                                            Select Case CurrentToken.ID
                                                Case 30
                                                Case 9000
                                                    If inpat Then
                                                        inpat = False
                                                    Else
                                                        Exit Function
                                                    End If
                                                Case 35
                                                    inpat = True
                                                Case 8000, 1
                                                    If CurrentToken.Key = "VariableAssignmentForEachIn" Or CurrentToken.Key = "ObjectToken" Then
                                                        FindVariable = tokenstream
                                                        typ = EnumVarType.VAR_ENUMERATOR
                                                    End If
                                                    Exit Function
                                                Case 56778
                                                Case 8010
                                                    If Editor1.Document.GetTokenText(CurrentToken).ToLower <> "in" Then
                                                        Exit Function
                                                    End If
                                                Case Else
                                                    Exit Function
                                            End Select
                                        Loop
                                    End If

                                End If
                            End If

                    End Select
                Loop
            End If

        End Function
        ''' <summary>
        ''' Collects the argument tokens of the call at token by reading forward after it, one inner
        ''' Collection per argument. A 40 at depth 0 opens the list, a 34 at depth 1 starts the next
        ''' argument and a 34 at depth 0 ends the scan; 40 and 41 tokens themselves are never
        ''' stored. Example: for f followed by 40 a 34 b 41 the result is [[a], [b]]. On Error
        ''' Resume Next skips a failing statement and carries on.
        ''' </summary>
        Function GetArgs(ByVal token As TokenBase) As Collection
            On Error Resume Next
            Dim retvalue As New Collection
            Dim inpat As Boolean = False
            Dim parcount As Long = 0
            Dim isargs As Boolean = False
            Dim argindex As Long = 0
            Dim ischar As Boolean = False

            With Editor1.Document
                Dim tokenstream = .GetTokenStream(.Tokens.IndexOf(token.StartOffset))
                tokenstream.Read()
                Do Until tokenstream.IsDocumentEnd

                    token = CType(tokenstream.Read, TokenBase)


                    Select Case token.ID
                        Case 40
                            If parcount = 0 Then
                                retvalue.Add(New Collection())
                                argindex += 1
                                ischar = True
                            End If
                            parcount += 1
                        Case 41
                            parcount -= 1
                        Case 35
                            inpat = True
                        Case 9000
                            If inpat Then
                                inpat = False
                            Else
                                Exit Do
                            End If
                        Case 34
                            If parcount = 1 Then
                                retvalue.Add(New Collection())
                                argindex += 1
                            ElseIf parcount = 0 Then
                                'return immediately
                                Exit Do
                            Else
                                ' Tokens deeper than the first level, 34 included, stay in the
                                ' current argument.
                                CType(retvalue(argindex), Collection).Add(token)
                            End If
                        Case 30
                            isargs = True
                        Case Else
                            'if parcount is > 0 then we can assume that all
                            'tokens we see here are parameters
                            If parcount = 0 Then
                                ' At depth 0 a token ends the scan once a 40 list was read; after
                                ' a 30 it instead opens an unbracketed list counted as depth 1,
                                ' and otherwise the call has no arguments.
                                If ischar Then
                                    Exit Do
                                ElseIf isargs Then
                                    ischar = True
                                    retvalue.Add(New Collection())
                                    argindex += 1
                                    parcount += 1
                                Else
                                    Exit Do
                                End If
                            Else
                                CType(retvalue(argindex), Collection).Add(token)
                            End If
                    End Select
                Loop
                If parcount <> 0 Then

                End If
                Return retvalue
            End With

        End Function
        ''' <summary>
        ''' Builds the string value of an expression's tokens. Text of 100022 tokens is appended as
        ''' written; 8000 tokens keyed VariableAssignmentArg are replaced by the recursively
        ''' resolved, lowercased value of the argument funcargs holds for that parameter, and other
        ''' 8000 tokens by GetVarContent. Other IDs add nothing, and with On Error Resume Next a
        ''' failed lookup just skips its concatenation.
        ''' </summary>
        Function GetTokenTextAsStringResolved(ByRef coll As Collection) As String
            On Error Resume Next
            GetTokenTextAsStringResolved = ""
            Dim tok As TokenBase

            For Each tok In coll
                If tok.ID = 100022 Then
                    GetTokenTextAsStringResolved &= Editor1.Document.GetTokenText(tok)
                ElseIf tok.ID = 8000 Then
                    If tok.Key.ToLower = "variableassignmentarg" Then
                        GetTokenTextAsStringResolved = GetTokenTextAsStringResolved & GetTokenTextAsStringResolved(funcargs.Item(Editor1.Document.GetTokenText(tok).ToLower)).ToString.ToLower
                    Else
                        GetTokenTextAsStringResolved &= GetVarContent(tok)
                    End If
                End If

            Next
        End Function
        ''' <summary>
        ''' Walks backward from token to the nearest earlier 8000 token with the same lowercased
        ''' text. If GetVarAssignments finds a 31 after it, the texts of its 100018, 100022, 100016
        ''' and 100015 tokens are concatenated and 8000 tokens resolved recursively. A reference to
        ''' the variable itself resolves from that assignment token, so an assignment building on
        ''' its previous value uses the assignment before it. The walk stops at the first same-named
        ''' token either way, giving an empty string when it is not an assignment.
        ''' </summary>
        Function GetVarContent(ByVal token As TokenBase) As String
            On Error Resume Next
            Dim tokenstream As TokenStream
            Dim instring As Boolean
            Dim strVarToResolve As String

            tokenstream = Editor1.Document.GetTokenStream(Editor1.Document.Tokens.IndexOf(token.StartOffset))
            instring = False
            strVarToResolve = Editor1.Document.GetTokenText(token).ToLower
            GetVarContent = ""
            Do Until tokenstream.Position = 0
                token = CType(tokenstream.ReadReverse, TokenBase)

                Select Case token.ID
                    Case 8000
                        If Editor1.Document.GetTokenText(token).ToLower = strVarToResolve Then
                            instring = False
                            Dim coll As Collection = GetVarAssignments(token, instring)
                            Dim assignTok As TokenBase = token
                            If instring Then
                                For Each token In coll


                                    Select Case token.ID
                                        Case 100018, 100022, 100016, 100015
                                            GetVarContent = GetVarContent & Editor1.Document.GetTokenText(token)
                                        Case 8000
                                            If Editor1.Document.GetTokenText(token).ToLower = strVarToResolve Then
                                                GetVarContent = GetVarContent & GetVarContent(assignTok)
                                            Else
                                                GetVarContent = GetVarContent & GetVarContent(token)
                                            End If
                                    End Select
                                Next
                                Exit Do
                            Else
                                Exit Do
                            End If
                        End If
                End Select
            Loop
        End Function
        ''' <summary>
        ''' Returns the right-hand tokens of an assignment: found turns True at a 31 token, after
        ''' which 100018, 100022, 100016, 100015 and 8000 tokens are collected until an unexcused
        ''' 9000. One of those IDs before any 31 ends the scan with found False and nothing
        ''' collected; other IDs, 33 included, are passed over.
        ''' </summary>
        Function GetVarAssignments(ByVal token As TokenBase, ByRef found As Boolean) As Collection
            On Error Resume Next
            Dim retvalue As New Collection

            Dim tokenstream As TokenStream
            Dim inpat As Boolean
            tokenstream = Editor1.Document.GetTokenStream(Editor1.Document.Tokens.IndexOf(token.StartOffset))
            found = False
            inpat = False
            ' This first read is discarded, so the scan starts after token.
            token = CType(tokenstream.Read(), TokenBase)

            Do Until tokenstream.IsDocumentEnd
                token = CType(tokenstream.Read, TokenBase)

                Select Case token.ID
                    Case 31
                        found = True
                    Case 35
                        inpat = True
                    Case 9000
                        If inpat Then
                            inpat = False
                        Else
                            Exit Do
                        End If
                    Case 100018, 100022, 100016, 100015
                        If found Then
                            retvalue.Add(token)
                        Else
                            Exit Do
                        End If
                    Case 8000
                        If found Then
                            retvalue.Add(token)
                        Else
                            Exit Do
                        End If
                    Case 33
                End Select
            Loop
            Return retvalue
        End Function

        ''' <summary>
        ''' Reads the parameter list after the method name token and maps each lowercased parameter
        ''' name to the call argument at the same position in collargs, or to an empty string when
        ''' the call passed fewer. Example: parameters a and b with collargs [[x]] give a to [x] and
        ''' b to an empty string. Returns Nothing when collargs is empty.
        ''' </summary>
        Function GetMethodArguments(ByVal token As TokenBase, ByRef collargs As Collection) As SortedList

            Dim retvalue As SortedList = Nothing
            If collargs.Count = 0 Then
                Return Nothing
            Else
                Dim insearch As Boolean
                Dim instring As Boolean = False
                Dim tokenstream As TokenStream
                Dim searchList As New Collection
                Dim inpat As Boolean = False
                insearch = True
                tokenstream = Editor1.Document.GetTokenStream(token)
                ' This read consumes the method name token.
                token = CType(tokenstream.Read, TokenBase)
                'ignore the function name

                Do
                    token = CType(tokenstream.Read, TokenBase)
                    Select Case token.ID
                        Case 35
                            inpat = True
                        Case 9000
                            If inpat Then
                                inpat = False
                            Else
                                Exit Do
                            End If
                        ' A 40 or 34 arms instring, so only the next 8000 or 8020 token is taken
                        ' as a parameter name; a 41 ends the list normally.
                        Case 40

                            instring = True
                            insearch = True
                        Case 30
                        Case 41
                            Exit Do
                        Case 8020, 8000
                            If instring Then
                                searchList.Add(Editor1.Document.GetTokenText(token).ToLower)
                                instring = False
                            End If
                        Case 34
                            instring = True
                            insearch = True
                        Case 27
                            insearch = False
                        Case 25
                            insearch = True
                        ' A 24 or any unlisted ID returns before the map is built, so the result
                        ' is Nothing.
                        Case 24
                            Return retvalue
                        Case Else
                            Return retvalue
                    End Select
                Loop
                Dim args As SortedList = New SortedList
                For lngcount As Integer = 1 To searchList.Count
                    ' ContainsKey keeps the first position of a repeated name, since
                    ' SortedList.Add throws on a duplicate key.
                    If Not args.ContainsKey(searchList.Item(lngcount).ToString.ToLower) Then
                        If collargs.Count >= lngcount Then
                            args.Add(searchList.Item(lngcount).ToString.ToLower(), collargs.Item(lngcount))
                        Else
                            args.Add(searchList.Item(lngcount).ToString.ToLower(), "")
                        End If
                    End If
                Next
                GetMethodArguments = args
            End If


        End Function

    End Class
End Namespace
