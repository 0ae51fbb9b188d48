Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components.EditorSnapin

Public Class PSLanguageTests
    Private Shared Function Lexed(script As String) As Document
        Dim doc As New Document()
        doc.Language = New PSLanguage(Nothing).DefineLanguage()
        doc.Text = script
        Return doc
    End Function

    Private Shared Function TokenOf(doc As Document, text As String) As IToken
        For Each t As IToken In doc.Tokens
            If doc.GetTokenText(t) = text Then Return t
        Next
        Return Nothing
    End Function

    ' Highlighting and completion switch on the token keys and IDs the PowerShell language gives.
    <Fact>
    Public Sub LexesVariableCmdletStringAndComment()
        Dim doc = Lexed("$name = Get-ChildItem ""c"" # note" & vbLf)
        Dim t = TokenOf(doc, "$name")
        Assert.Equal("VariableToken", t.Key)
        Assert.Equal(32, t.ID)
        Assert.Equal("CmdletToken", TokenOf(doc, "Get-ChildItem").Key)
        Assert.Equal(24, TokenOf(doc, "c").ID)
        Assert.Equal("String", TokenOf(doc, "c").Key)
        Assert.Equal("CommentStartToken", TokenOf(doc, "#").Key)
        Assert.Equal(18, TokenOf(doc, "note").ID)
    End Sub

    ' Format document re-indents blocks by brace depth and collapses blanks inside a line.
    <Fact>
    Public Sub FormatTextRangeIndentsBlocks()
        Dim doc = Lexed("if ($a) {" & vbLf & "      Get-Item   $b" & vbLf & "  }" & vbLf)
        doc.Language.FormatTextRange(doc, New TextRange(0, doc.Length))
        Assert.Equal("if ($a) {" & vbLf & vbTab & "Get-Item $b" & vbLf & "}" & vbLf, doc.Text)
    End Sub
End Class
