Imports System.Threading

' The SQL editor in the main window: the T-SQL syntax check and its error list, format, and run,
' which hands the file to the console.
<Collection("App")>
Public Class SqlEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sql")
    Private ReadOnly ed As EditorSQL

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        IO.File.WriteAllText(file, "SELECT 1" & vbCrLf)
        ed = fx.OpenEditor(Of EditorSQL)(file)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.CloseEditor(ed)
        IO.File.Delete(file)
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

    ' Sets the text and moves the caret off the edited line, which runs the check; returns the
    ' error list rows as "line:column" and the lines marked.
    Private Function Check(ByVal text As String) As String
        Return fx.Ui(Function()
                         ed.SyntaxEditorMain.Document.Text = text
                         ed.SyntaxEditorMain.Caret.Offset = 0
                         Application.DoEvents()
                         Dim rows = ed.UserControlErrorList1.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(1).Text)
                         Dim marks = Enumerable.Range(0, ed.ErrorLayer.Count).Select(Function(i) ed.SyntaxEditorMain.Document.OffsetToPosition(ed.ErrorLayer(i).TextRange.StartOffset).Line + 1)
                         Return String.Join(",", rows) & "|" & String.Join(",", marks)
                     End Function)
    End Function

    ' With the check on, a syntax error is listed with its place and marked; correct SQL clears
    ' both. With the check off nothing is listed.
    <Fact>
    Public Sub SyntaxCheckListsAndMarksErrors()
        ' No check runs while a debug session is on; earlier runs may have left one marked.
        PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.inactive
        fx.Ui(Sub() ed.SyntaxCheckToolStripMenuItem.Checked = True)
        Assert.Equal("2:3|2", Check("SELECT name," & vbLf & "  FROM t" & vbLf))
        Assert.Equal("|", Check("SELECT name" & vbLf & "  FROM t" & vbLf))
        fx.Ui(Sub() ed.SyntaxCheckToolStripMenuItem.Checked = False)
        Assert.Equal("|", Check("SELECT name," & vbLf & "  FROM t" & vbLf))
        fx.Ui(Sub() ed.SyntaxCheckToolStripMenuItem.Checked = True)
    End Sub

    ' Run (F5) is on once a run in the console has ended; it saves the script and types its path
    ' into the console.
    <Fact>
    Public Sub F5SavesAndHandsTheFileToTheConsole()
        fx.TypeLine("1")
        Assert.True(fx.Ui(Function() ed.ButtonItemRun.Enabled))
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = "SELECT 2" & vbLf)
        fx.SendKeyTo(ed.SyntaxEditorMain, Keys.F5)
        Assert.Equal("SELECT 2" & vbCrLf, IO.File.ReadAllText(file))
        Assert.True(ConsoleShows("> " & file))
    End Sub

    ' A right-click on the text opens the editor's menu; over the text means the hit test's text
    ' kind, which the editor asks for by its number.
    <Fact>
    Public Sub RightClickOnTextOpensTheMenu()
        Dim at = fx.Ui(Function() ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(2))
        fx.MouseClickOn(ed.SyntaxEditorMain, MouseButtons.Right, New Drawing.Point(at.X + 2, at.Y + 2))
        Assert.True(fx.Ui(Function() ed.ContextMenuStrip1.Visible))
        fx.Ui(Sub() ed.ContextMenuStrip1.Close())
    End Sub

    ' Format indents the lines inside brackets by one tab per level.
    <Fact>
    Public Sub FormatIndentsBracketedLines()
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "SELECT *" & vbLf & "FROM (" & vbLf & "SELECT 1 AS x" & vbLf & ") t" & vbLf
                  ed.SyntaxEditorMain.Caret.Offset = 0
              End Sub)
        fx.Ui(Sub() ed.AutoformatToolStripMenuItem.PerformClick())
        Assert.Equal("SELECT *" & vbLf & "FROM (" & vbLf & vbTab & "SELECT 1 AS x" & vbLf & ") t" & vbLf, ed.SyntaxEditorMain.Document.Text)
    End Sub

    ' A bracket opening a line keeps the rest of that line right after it.
    <Fact>
    Public Sub FormatKeepsTheLineAfterALeadingBracket()
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "SELECT *" & vbLf & "FROM" & vbLf & "(SELECT 1 AS x) t" & vbLf
                  ed.SyntaxEditorMain.Caret.Offset = 0
              End Sub)
        fx.Ui(Sub() ed.AutoformatToolStripMenuItem.PerformClick())
        Assert.Equal("SELECT *" & vbLf & "FROM" & vbLf & "(SELECT 1 AS x) t" & vbLf, ed.SyntaxEditorMain.Document.Text)
    End Sub
End Class
