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

    Private Function Open() As EditorSnippets
        Return fx.Ui(Function()
                         fx.App.OpenFile(file)
                         Return CType(fx.App.BarMainApp.SelectedDockContainerItem.Control.Controls(0), EditorSnippets)
                     End Function)
    End Function

    Private Sub Close(ByVal ed As EditorSnippets)
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Modified = False
                  fx.App.BarMainApp.CloseDockTab(fx.App.BarMainApp.SelectedDockContainerItem)
              End Sub)
    End Sub

    ' A snippet with a field opens with its title and the field's default in the code; saving
    ' writes the new title and the field back as a declaration.
    <Fact>
    Public Sub SnippetOpensAndSavesWithItsFields()
        Dim snippet As New CodeSnippet("Greet", "PowerShell", "Write-Host ""Hello $name$""")
        snippet.Author = "me"
        snippet.Declarations.Add(New CodeSnippetLiteral("name", "Who to greet", "World"))
        snippet.SaveToXml(file)

        Dim ed = Open()
        Assert.Equal("Greet", ed.txtTitle.Text)
        Assert.Equal("Write-Host ""Hello World""", ed.SyntaxEditorMain.Document.Text)
        Dim field = ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")(0)
        Assert.Equal("World", ed.SyntaxEditorMain.Document.GetSubstring(field.TextRange))

        fx.Ui(Sub() ed.txtTitle.Text = "Greet someone")
        ' Save works on the tab the user is in: go to the console tab and back. (Under Mono the
        ' fields' focus enters the editor before it has its tab, so it is not entered again.)
        fx.Ui(Sub()
                  Dim bar = fx.App.BarMainApp
                  Dim tab = bar.SelectedDockContainerItem
                  bar.SelectedDockContainerItem = fx.App.DockContainerItemConsole
                  bar.SelectedDockContainerItem = tab
                  fx.App.SaveFile()
              End Sub)
        Assert.False(ed.SyntaxEditorMain.Document.Modified)
        Close(ed)

        Dim saved = CodeSnippet.LoadFromXml(file, False)(0)
        Assert.Equal({"Greet someone", "me"}, {saved.Title, saved.Author})
        Assert.Equal("Write-Host ""Hello $param1$""", saved.CodeText)
        Assert.Equal("param1", saved.Declarations(0).ID)
    End Sub
End Class
