Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.Text.RegularExpressions

<DoNotObfuscate()> _
Module mGlobals

#Region "Enums"


    ''' <summary>
    ''' Values need not be unique or in order. Names that share a value are aliases: a comparison or
    ''' Select Case cannot tell them apart, and ToString gives only one of the names.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum tokenIDVBS
        'VBScript Mode remapping
        PreProcess = 50890
        ObjectToken = 1 'begin special tokens
        ErrReservedWordToken = 10
        EndErrReservedWordToken = 11
        SubReservedWordToken = 20
        EndSubReservedWordToken = 21
        FunctionReservedWordToken = 22
        EndFunctionReservedWordToken = 23
        SubNameObjectLive = 24 'to help AutoComplete find sub names that are being type in
        ByRefObject = 25
        ByValObject = 27
        WhitespaceToken = 30
        AssignmentToken = 31
        OperatorToken = 32
        PunctuationTokenDot = 33
        PunctuationTokenComma = 34
        PunctuationTokenUnderline = 35
        OpenParenthesisPatternGroup = 40
        ''' <summary>
        ''' Same value, 40, as OpenParenthesisPatternGroup; the close pair shares 41 the same way.
        ''' </summary>
        OpenParenthesisToken = 40
        CloseParenthesisPatternGroup = 41
        CloseParenthesisToken = 41
        Method = 50 'used to denote a method
        'begin VarName and SubName tokens
        ExplicitVariables = 8000 'begin VarName tokens
        ''' <summary>
        ''' Every variable name from here to VariableIndirect is 8000, so they all compare equal.
        ''' </summary>
        VariableAssignmentArray = 8000 'VariableValue for index of Array corresponds to the variable's token value
        VariableAssignmentForEachIn = 8000 'VariableValue for index of Array corresponds to the variable's token value
        VariableAssignmentObject = 8000 'VariableValue for index of Object_id corresponds to the variable's token value
        VariableAssignmentConst = 8000 'VariableValue for index of Const corresponds to the variable's token value
        VariableAssignmentDim = 8000
        VariableAssignmentRedim = 8000
        VariableAssignmentWith = 8000
        VariableAssignmentPublic = 8000
        VariableAssignmentPrivate = 8000
        Variable = 8000
        VariableAssignmentGeneral = 8000 'Variable Value corresponds to their respective index
        VariableAssignmentForeach = 8000
        VariableAssignmentArg = 8000
        VariableIndirect = 8000
        ReservedWordToken = 8010
        ''' <summary>
        ''' Same value, 8010, as ReservedWordToken.
        ''' </summary>
        SetToken = 8010 'set token will be followed with a variable name whose value will the set to anything
        IdentifierToken = 8020 'token=>value : i->IdentifierDefn
        LineTerminatorToken = 9000
        ''' <summary>
        ''' Same value, 9000, as LineTerminatorToken.
        ''' </summary>
        CommentEndToken = 9000
        'begin Boolean and Number tokens
        BooleanToken = 100001
        ReservedWordOperatorToken = 100003
        'Begin structure tokens
        ForReservedWordToken = 100004
        EndForReservedWordToken = 100005
        'vbs Special If gets an EndIfToken
        IfOneReservedWordToken = 100006
        ''' <summary>
        ''' Derived from IfOneReservedWordToken: 100007 and 100008, just below
        ''' EndIfReservedWordToken at 100009. Changing the base moves both.
        ''' </summary>
        IfSpecialReservedWordToken = IfOneReservedWordToken + 1
        IfReservedWordToken = IfOneReservedWordToken + 2
        EndIfReservedWordToken = 100009
        StructureWord = 56778 'If, do, while, for and so on

        SelectReservedWordToken = 100010
        EndSelectReservedWordToken = 100011
        DoReservedWordToken = 100012
        EndDoReservedWordToken = 100013
        ''' <summary>
        ''' DoReservedWordToken + 1 is 100013, the same value as EndDoReservedWordToken.
        ''' </summary>
        WhileReservedWordToken = DoReservedWordToken + 1
        EndWhileReservedWordToken = 100014
        ''' <summary>
        ''' Same value, 100015, as RealNumberToken below.
        ''' </summary>
        ExitTokens = 100015
        'usually accompanied with a SetToken (but not always i.e. set adoConn = nothing)
        WithReservedWordToken = 100100
        EndWithReservedWordToken = 100101
        'End structure tokens
        SubNameObject = 10000
        ''' <summary>
        ''' Same value, 10000, as SubNameObject.
        ''' </summary>
        FunctionNameObject = 10000
        'Begin Constants Tokens
        RealNumberToken = 100015
        IntegerNumberToken = 100016
        HexIntegerNumberToken = 100017
        StringDefaultToken = 100018
        StringStartToken = 100019
        StringEndToken = 100020
        StringEscapedCharacterToken = 100021
        ''' <summary>
        ''' StringDefaultToken2 to 4 are all 100022, which is also SignatureReservedWordToken.
        ''' </summary>
        StringDefaultToken2 = 100022
        StringDefaultToken3 = 100022
        StringDefaultToken4 = 100022
        'End Constants Tokens
        'Begin Class Token
        ClassReservedWordToken = 753001
        ''' <summary>
        ''' Class tokens are offsets from ClassReservedWordToken: +1 to +7 give 753002 to 753008, so
        ''' changing the base moves all of them.
        ''' </summary>
        EndClassReservedWordToken = ClassReservedWordToken + 1
        PropertyReservedWordToken = ClassReservedWordToken + 2
        EndPropertyReservedWordToken = ClassReservedWordToken + 3
        PropertyDescriptionGet = ClassReservedWordToken + 4
        PropertyDescriptionLet = ClassReservedWordToken + 5
        ClassDescription = ClassReservedWordToken + 6
        'like Sub's we remember virtual and realized New and Terminate should we use them
        NewDescription = ClassReservedWordToken + 7
        'End Class Token
        'Begin Comments Token
        CommentDefaultToken = 12000
        CommentStartToken = 120001
        'need end, and not inCommentToken (/*) 
        'End Comments Tokens
        'Begin Encrypted Tokens
        EncryptedDefaultToken = 345001
        EncryptedStartToken = 345002
        EncryptedEndToken = 345003
        ''' <summary>
        ''' 345011 sits above the brace and comment values listed after it.
        ''' </summary>
        ReservedWordTokenIgnore = 345011 '( end | if | for | select | next | if | loop | else | elseif | case | end if)
        OpenCurlyBraceToken = 345004
        CloseCurlyBraceToken = 345005
        OpenSquareBraceToken = 345006
        CloseSquareBraceToken = 345007
        PunctuationToken = 345008 'punctuation token part to be used with the constant tokens, collate them as varName tokens
        NullToken = 345009
        ''' <summary>
        ''' All four multiline comment names share 345010.
        ''' </summary>
        MultiLineCommentToken = 345010 'begin multiline comment markers
        MultiLineCommentDefaultToken = 345010
        MultiLineCommentStartToken = 345010 'remember the startToken so endToken could match it
        MultiLineCommentEndToken = 345010
        'End Encrypted Tokens
        SignatureReservedWordToken = 100022
        EndSignatureReservedWordToken = 100023
        RegionReservedWordToken = 100024
        EndRegionReservedWordToken = 100025
        ''' <summary>
        ''' 10028 and 10029 fall in the 10000 range near SubNameObject, not with the 100000 region
        ''' tokens.
        ''' </summary>
        RegionDescription = 10028
        RegionDebug = 10029
        ConstRegionReservedWordToken = 100026
        EndConstRegionReservedWordToken = 100027
        ''' <summary>
        ''' The plain Declare name is 8000, like the other variable names; the Declare variants use
        ''' 8301 to 8312.
        ''' </summary>
        VariableAssignmentDeclare = 8000
        VariableAssignmentDeclareIntro = 8312
        VariableAssignmentDeclareNew = 8311
        VariableAssignmentDeclareCOM = 8301
        VariableAssignmentDeclareCOMAssign = 8302
        VariableAssignmentDeclareLDAP = 8303
        VariableAssignmentDeclareLDAPAssign = 8304
        VariableAssignmentDeclareWinNT = 8305
        VariableAssignmentDeclareWinNTAssign = 8306
        VariableAssignmentDeclarePID = 8307
        VariableAssignmentDeclarePIDAssign = 8308
        VariableAssignmentDeclareWMI = 8309
        VariableAssignmentDeclareWMIAssign = 8310
        'Begin PreProcessor Tokens
        RegionPreProcessorDirectiveStartToken = 100023
        PreProcessorDirectiveEndToken = 100024
        EndRegionPreProcessorDirectiveStartToken = 100025
        PreProcessorDirectiveDefaultToken = 100026
        ''' <summary>
        ''' 0 is the value of any unassigned tokenIDVBS variable.
        ''' </summary>
        TokenDefault = 0
        NativeTypeToken = 100030
        DefaultToken = 100000
        SnippetTypeToken = 99999
        Include = 12345

    End Enum
#End Region

End Module
