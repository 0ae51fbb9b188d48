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
End Module
