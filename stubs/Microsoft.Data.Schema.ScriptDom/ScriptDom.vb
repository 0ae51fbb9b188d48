' Replacement for Microsoft.Data.Schema.ScriptDom: the names the SQL editor calls; the parsing is done by
' Microsoft.SqlServer.TransactSql.ScriptDom.
Imports Pkg = Microsoft.SqlServer.TransactSql.ScriptDom

Namespace Microsoft.Data.Schema.ScriptDom

    ''' <summary>One syntax error found by a parser: where it is (1-based line and column) and what it is.</summary>
    Public Class ParseError

        Friend Sub New(ByVal [error] As Pkg.ParseError)
            Line = [error].Line
            Column = [error].Column
            Message = [error].Message
        End Sub

        Public ReadOnly Property Line As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Message As String

    End Class

    ''' <summary>The script a parser built from the text.</summary>
    Public Interface IScriptFragment
    End Interface

    Friend Class ScriptFragment
        Implements IScriptFragment

        Friend ReadOnly Fragment As Pkg.TSqlFragment

        Friend Sub New(ByVal fragment As Pkg.TSqlFragment)
            Me.Fragment = fragment
        End Sub

    End Class

End Namespace
