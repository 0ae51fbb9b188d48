Imports ActiproSoftware.SyntaxEditor

' The snippet file editor in the main window: a .snippet file opens with its details and fields,
' and saving writes them back.
<Collection("App")>
Public Class SnippetEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".snippet")

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(file)
    End Sub

    Private Sub Write()
        Dim snippet As New CodeSnippet("Greet", "PowerShell", "Write-Host ""Hello $name$""")
        snippet.Author = "me"
        snippet.Declarations.Add(New CodeSnippetLiteral("name", "World", "Who to greet"))
        snippet.SaveToXml(file)
    End Sub

    ' The fields of the code as "text|text" (the "Snippet" span indicators).
    Private Function Fields(ByVal ed As EditorSnippets) As String
        Return fx.Ui(Function()
                         Dim layer = ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
                         Return String.Join("|", Enumerable.Range(0, layer.Count).Select(Function(i) ed.SyntaxEditorMain.Document.GetSubstring(layer(i).TextRange)))
                     End Function)
    End Function

    ' Runs act on the UI thread; a message box it shows (a field that lost its text asks for a
    ' selection) is closed and counted.
    Private Function Boxes(ByVal act As Action) As Integer
        Return fx.Answering(act, Sub(f) f.Close()).Count
    End Function

    ' A snippet with a field opens with its title and the field's default in the code; the field
    ' keeps its text through the XML tab; saving writes the new title and the field back as a
    ' declaration with that text, and reopening shows it again.
    <Fact>
    Public Sub SnippetOpensAndSavesWithItsFields()
        Write()
        Dim ed As EditorSnippets = Nothing
        Dim shown = Boxes(Sub() ed = fx.OpenEditor(Of EditorSnippets)(file))
        Assert.Equal("Greet", fx.Ui(Function() ed.txtTitle.Text))
        Assert.Equal("Write-Host ""Hello World""", fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Assert.Equal("World", Fields(ed))

        shown += Boxes(Sub()
                           ed.TabControl.SelectedTab = ed.TabItem2
                           ed.TabControl.SelectedTab = ed.TabItem1
                       End Sub)
        Assert.Equal("Write-Host ""Hello World""", fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Assert.Equal("World", Fields(ed))

        shown += Boxes(Sub()
                           ed.txtTitle.Text = "Greet someone"
                           fx.App.SaveFile()
                       End Sub)
        Assert.False(fx.Ui(Function() ed.SyntaxEditorMain.Document.Modified))
        fx.CloseEditor(ed)

        Dim saved = CodeSnippet.LoadFromXml(file, False)(0)
        Assert.Equal({"Greet someone", "me"}, {saved.Title, saved.Author})
        Assert.Equal("Write-Host ""Hello $param1$""", saved.CodeText)
        Assert.Equal({"param1", "World", "Who to greet"}, {saved.Declarations(0).ID, saved.Declarations(0).Default, saved.Declarations(0).ToolTip})
        Assert.Single(saved.Declarations)

        shown += Boxes(Sub() ed = fx.OpenEditor(Of EditorSnippets)(file))
        Assert.Equal("World", Fields(ed))
        fx.CloseEditor(ed)
        Assert.Equal(0, shown)
    End Sub

    ' A right-click on a field enables its items; Edit Details opens the field dialog with the
    ' field's value.
    <Fact>
    Public Sub FieldContextItemsOpenTheFieldDialog()
        Write()
        Dim ed = fx.OpenEditor(Of EditorSnippets)(file)
        Try
            Dim at = fx.Ui(Function() ed.SyntaxEditorMain.SelectedView.GetCharacterBounds("Write-Host ""Hello W".Length))
            fx.MouseClickOn(ed.SyntaxEditorMain, MouseButtons.Right, New Drawing.Point(at.X + 2, at.Y + 2))
            Assert.True(fx.Ui(Function() ed.ContextMenuSnippet.Visible))
            Assert.True(fx.Ui(Function() ed.EditDetailsToolStripMenuItem.Enabled AndAlso ed.DeleteFieldDefinitionToolStripMenuItem.Enabled))
            Dim shown = fx.Answering(Sub()
                                         ed.ContextMenuSnippet.Close()
                                         ed.EditDetailsToolStripMenuItem.PerformClick()
                                     End Sub, Sub(f) f.DialogResult = DialogResult.Cancel)
            Assert.Single(shown)
            Assert.Contains("|World|", shown(0) & "|")
        Finally
            fx.CloseEditor(ed)
        End Try
    End Sub

    ' Malformed XML on the XML tab is reported: saving says so and leaves the file and the
    ' modified document as they were, and leaving the tab says so and keeps the code.
    <Fact>
    Public Sub MalformedXmlIsReportedAndNotSaved()
        Write()
        Dim before = IO.File.ReadAllText(file)
        Dim ed = fx.OpenEditor(Of EditorSnippets)(file)
        Try
            Boxes(Sub() ed.TabControl.SelectedTab = ed.TabItem2)
            Assert.Equal(1, Boxes(Sub()
                                      ed.XMLEditor.Document.Text = "<CodeSnippets><CodeSnippet>"
                                      ed.txtAuthor.Text = "you"
                                      fx.App.SaveFile()
                                  End Sub))
            Assert.Equal(before, IO.File.ReadAllText(file))
            Assert.True(fx.Ui(Function() ed.SyntaxEditorMain.Document.Modified))
            Assert.Equal(1, Boxes(Sub() ed.TabControl.SelectedTab = ed.TabItem1))
            Assert.Equal("Write-Host ""Hello World""", fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Finally
            fx.CloseEditor(ed)
        End Try
    End Sub
End Class
