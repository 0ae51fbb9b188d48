Option Explicit On

Partial Friend Module GlobalVars
    ' Define an enum type of settings for token types.
    Public Enum TokenID
        ''' <summary>
        ''' Numbering starts at 1 and each later member adds one, so inserting or reordering members
        ''' changes the code of every token after it.
        ''' </summary>
        whitespace = 1
        lineterminator
        command_option
        operator_comma
        bracket_open
        bracket_close
        curly_open
        curly_close
        number_real
        number_integer
        var_indicator
        var
        operators
        commandlet
        aliaslet
        method
        catchall
        comment
        commentstart
        commentwhitespace
        operator_dot
        operator_equal
        lineseparator
        stringtype
        par_open
        par_close
        psoperator
        psstructs
        filepath
        func
        number
        variable
        AutoVariables
        dsc_resources
        nested_dscproperties
    End Enum

    ''' <summary>
    ''' Token IDs the formatter (PSPlusLanguage.FormatTextRange) looks for. The shared ones carry
    ''' the same codes as TokenID; the others have codes that no TokenID member uses.
    ''' </summary>
    Public Enum DotNetTokenID
        Whitespace = TokenID.whitespace
        LineTerminator = TokenID.lineterminator
        OpenCurlyBrace = TokenID.curly_open
        CloseCurlyBrace = TokenID.curly_close
        [Operator] = TokenID.operators
        Comment = TokenID.comment
        OpenParenthesis = TokenID.par_open
        CloseParenthesis = TokenID.par_close
        Region = 100
        PlusSign = 101
        MinusSign = 102
        PS_Begin = 103
    End Enum

    ''' <summary>
    ''' Token IDs the autocomplete trigger (PSEditorControl) stops at. Whitespace and NewLine carry the
    ''' TokenID codes; the others have codes that no TokenID member uses.
    ''' </summary>
    Public Enum PSSyntaxTokenKeys
        None = 0
        Whitespace = TokenID.whitespace
        NewLine = TokenID.lineterminator
        VariableScope = 110
        VersionHint = 111
    End Enum
End Module
