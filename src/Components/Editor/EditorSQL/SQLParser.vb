Imports System.IO
Imports Microsoft.Data.Schema.ScriptDom
Imports Microsoft.Data.Schema.ScriptDom.Sql

Namespace Components.Editor.EditorSQL
''' <summary>
''' Runs the T-SQL parser of the chosen SQL Server version over a script for the editor's syntax
''' check. ParseCode returns the parse errors; Fragment then holds the parsed script.
''' </summary>
Friend Class SQLParser
    Private _fragment As IScriptFragment

    Friend ReadOnly Property Fragment() As IScriptFragment
        Get
            Return _fragment
        End Get
    End Property

    Friend Function ParseCode(ByVal version As SqlVersion, ByVal quotedIdentifiers As Boolean, ByVal text As String) As IList(Of ParseError)
        Dim parser As TSqlParser = TSqlParser.CreateParser(version, quotedIdentifiers)
        Dim errors As IList(Of ParseError) = Nothing
        Using reader As New StringReader(text)
            _fragment = parser.Parse(reader, errors)
        End Using
        Return errors
    End Function
End Class
End Namespace
