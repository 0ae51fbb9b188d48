' Replacement for Microsoft.Data.Schema.ScriptDom.Sql: T-SQL parsers handing the work to
' Microsoft.SqlServer.TransactSql.ScriptDom.
Imports System.IO
Imports Microsoft.Data.Schema.ScriptDom
Imports Pkg = Microsoft.SqlServer.TransactSql.ScriptDom

Namespace Microsoft.Data.Schema.ScriptDom.Sql

    ''' <summary>The T-SQL grammar: SQL Server 2000, 2005, 2008.</summary>
    Public Enum SqlVersion
        Sql80
        Sql90
        Sql100
    End Enum

    Public Class TSqlParser

        Private ReadOnly _parser As Pkg.TSqlParser

        Friend Sub New(ByVal parser As Pkg.TSqlParser)
            _parser = parser
        End Sub

        ''' <summary>A parser for the given grammar; initialQuotedIdentifiers is the QUOTED_IDENTIFIER setting at the start.</summary>
        Public Shared Function CreateParser(ByVal version As SqlVersion, ByVal initialQuotedIdentifiers As Boolean) As TSqlParser
            Select Case version
                Case SqlVersion.Sql80
                    Return New TSqlParser(New Pkg.TSql80Parser(initialQuotedIdentifiers))
                Case SqlVersion.Sql90
                    Return New TSqlParser(New Pkg.TSql90Parser(initialQuotedIdentifiers))
                Case Else
                    Return New TSql100Parser(initialQuotedIdentifiers)
            End Select
        End Function

        ''' <summary>Parses the script; errors receives the syntax errors (an empty list when there are none).</summary>
        Public Function Parse(ByVal input As TextReader, ByRef errors As IList(Of ParseError)) As IScriptFragment
            Dim found As IList(Of Pkg.ParseError) = Nothing
            Dim fragment As Pkg.TSqlFragment = _parser.Parse(input, found)
            errors = New List(Of ParseError)
            For Each e As Pkg.ParseError In found
                errors.Add(New ParseError(e))
            Next
            If fragment Is Nothing Then Return Nothing
            Return New ScriptFragment(fragment)
        End Function

    End Class

    Public Class TSql100Parser
        Inherits TSqlParser

        Public Sub New(ByVal initialQuotedIdentifiers As Boolean)
            MyBase.New(New Pkg.TSql100Parser(initialQuotedIdentifiers))
        End Sub

    End Class

End Namespace
