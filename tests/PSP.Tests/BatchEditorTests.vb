Imports System.Threading

' The batch editor in the main window: run in the console with arguments, the syntax check,
' comment and uncomment.
<Collection("App")>
Public Class BatchEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.Ui(Sub()
                  Dim tab = fx.App.BarMainApp.SelectedDockContainerItem
                  If TypeOf tab.Control.Controls(0) Is BATEditorControl Then
                      CType(tab.Control.Controls(0), BATEditorControl).SyntaxEditorMain.Document.Modified = False
                      fx.App.BarMainApp.CloseDockTab(tab)
                  End If
              End Sub)
        Directory.Delete(dir, True)
    End Sub

    ' Opens the file (or, for "*.bat", a new document) as the program does; returns its editor.
    Private Function Open(ByVal file As String) As BATEditorControl
        Return fx.Ui(Function()
                         fx.App.OpenFile(file)
                         Return CType(fx.App.BarMainApp.SelectedDockContainerItem.Control.Controls(0), BATEditorControl)
                     End Function)
    End Function

    ' Clicks the button while its input box is answered with text and OK.
    Private Sub Answer(ByVal button As DevComponents.DotNetBar.ButtonItem, ByVal text As String)
        Dim t As New Threading.Timer(Sub() fx.Ui(Sub()
                                                     For Each f In Application.OpenForms.OfType(Of FormInputBox).ToList()
                                                         f.TextBoxInput.Text = text
                                                         f.DialogResult = DialogResult.OK
                                                     Next
                                                 End Sub), Nothing, 300, 300)
        fx.Click(button)
        t.Dispose()
    End Sub

    ' True once the console shows text and, after it, its prompt again (so the next test types
    ' into a console that is waiting for input).
    Private Function ConsoleShows(ByVal text As String) As Boolean
        Dim until As Date = Date.Now.AddSeconds(30)
        While Date.Now < until
            ' The console wraps long lines at its width: its rows are read as one text.
            Dim all As String = fx.Ui(Function() fx.ConsoleText).Replace(vbCrLf, "")
            Dim i As Integer = all.LastIndexOf(text)
            If i >= 0 AndAlso all.IndexOf("PS ", i + text.Length) > 0 AndAlso PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then Return True
            Thread.Sleep(200)
        End While
        Return False
    End Function

    ' Run saves the changed file and sends its path with the arguments to the console.
    <Fact>
    Public Sub RunSavesAndSendsTheFileWithArguments()
        Dim file As String = Path.Combine(dir, "job.bat")
        IO.File.WriteAllText(file, "echo one" & vbCrLf)
        Dim ed = Open(file)
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = "@echo off" & vbCrLf & "echo one" & vbCrLf)
        Answer(ed.ButtonArgumentsNew, "alpha beta")
        fx.Click(ed.ButtonItemRun)
        Assert.StartsWith("@echo off", IO.File.ReadAllText(file))
        Assert.True(ConsoleShows(file & "  alpha beta"))
    End Sub

    ' A new, unsaved document runs from its temp .bat file.
    <Fact>
    Public Sub UnsavedDocumentRunsFromItsTempFile()
        Dim ed = Open("*.bat")
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = "echo temp run" & vbCrLf)
        fx.Click(ed.ButtonItemRun)
        Dim temp As String = ed._mytempname
        Assert.EndsWith(".bat", temp)
        Assert.StartsWith("echo temp run", IO.File.ReadAllText(temp))
        Assert.True(ConsoleShows(temp))
    End Sub

    ' A selection below the first line runs from the temp file, the lines above it as comments.
    <Fact>
    Public Sub SelectionRunPadsTheLinesAboveWithComments()
        Dim ed = Open("*.bat")
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "echo a" & vbCrLf & "echo b"
                  Dim start As Integer = ed.SyntaxEditorMain.Document.Text.IndexOf("echo b")
                  ed.SyntaxEditorMain.SelectedView.Selection.SelectRange(New ActiproSoftware.SyntaxEditor.TextRange(start, start + 6))
              End Sub)
        fx.Click(ed.ButtonItemRun)
        Assert.Equal({"REM discarded", "echo b"}, IO.File.ReadAllLines(ed._mytempname))
        Assert.True(ConsoleShows(ed._mytempname))
    End Sub

    ' Leaving an edited line checks the file: a GOTO to a missing label or an open "(" block is
    ' marked and shown in the status bar; fixing it clears the mark.
    <Fact>
    Public Sub SyntaxCheckMarksMissingLabelsAndOpenBlocks()
        Dim ed = Open("*.bat")
        Dim check = Function(text As String) fx.Ui(Function()
                                                       ed.SyntaxEditorMain.Document.Text = text
                                                       ed.SyntaxEditorMain.Caret.Offset = 0
                                                       ed.SyntaxEditorMain.Caret.Offset = text.Length
                                                       Dim layer = ed.ErrorLayer
                                                       If layer Is Nothing OrElse layer.Count = 0 Then Return ""
                                                       Return ed.SyntaxEditorMain.Document.GetSubstring(layer(0).TextRange) & "|" & fx.App.LabelStatus.Text
                                                   End Function)
        Dim marked = check("@echo off" & vbCrLf & "if errorlevel 1 goto fail" & vbCrLf & "echo ok" & vbCrLf)
        Assert.StartsWith("fail|", marked)
        Assert.Contains("'fail'", marked)
        Assert.Equal("", check("if errorlevel 1 goto fail" & vbCrLf & "goto :eof" & vbCrLf & ":fail" & vbCrLf & "call :fail x" & vbCrLf))
        Assert.StartsWith("(|", check("if exist x.txt (" & vbCrLf & "  echo yes" & vbCrLf & "echo done" & vbCrLf))
        Assert.Equal("", check("if exist x.txt (" & vbCrLf & "  echo yes" & vbCrLf & ") else (" & vbCrLf & "  echo no" & vbCrLf & ")" & vbCrLf))
    End Sub

    ' Comment puts "REM " before the line, uncomment takes it away.
    <Fact>
    Public Sub CommentAndUncommentLines()
        Dim ed = Open("*.bat")
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "echo a" & vbCrLf & "echo b" & vbCrLf
                  ed.SyntaxEditorMain.Caret.Offset = 0
              End Sub)
        fx.Click(ed.ButtonItemAddComment)
        Assert.Equal("REM echo a" & vbLf & "echo b" & vbLf, ed.SyntaxEditorMain.Document.Text)
        fx.Click(ed.ButtonItemRemoveComment)
        Assert.Equal("echo a" & vbLf & "echo b" & vbLf, ed.SyntaxEditorMain.Document.Text)
    End Sub
End Class
