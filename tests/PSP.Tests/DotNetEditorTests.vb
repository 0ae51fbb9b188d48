' The C#/VB.NET editor in the main window: check-compile as you type into the error list, Run in
' an AppDomain, and the references.
<Collection("App")>
Public Class DotNetEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly editors As New List(Of EditDotNet)

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each ed In editors
            fx.CloseEditor(ed)
        Next
        Directory.Delete(dir, True)
    End Sub

    ' Opens a file with the code as File > Open does; every window it shows on the way (a
    ' message box of a failed build) is closed and counted in boxes.
    Private Function Open(ByVal name As String, ByVal code As String, ByRef boxes As Integer) As EditDotNet
        Dim file As String = Path.Combine(dir, name)
        IO.File.WriteAllText(file, code)
        Dim ed As EditDotNet = Nothing
        boxes += fx.Answering(Sub() ed = fx.OpenEditor(Of EditDotNet)(file), Sub(f) f.Close()).Count
        editors.Add(ed)
        Return ed
    End Function

    ' Sets the text as typing does (each change is checked); returns how many boxes it showed.
    Private Function SetText(ByVal ed As EditDotNet, ByVal text As String) As Integer
        Return fx.Answering(Sub() ed.SyntaxEditorMain.Document.Text = text, Sub(f) f.Close()).Count
    End Function

    Private Function Rows(ByVal ed As EditDotNet) As List(Of String)
        Return fx.Ui(Function() ed.UserControlErrorList1.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & ":" & i.SubItems(2).Text).ToList())
    End Function

    ' Typing C# compiles it: errors are listed with their line; Run runs the clean code in its
    ' own domain.
    <Fact>
    Public Sub CSharpIsCheckedAsTypedAndRuns()
        Dim target As String = Path.Combine(dir, "cs.txt")
        Dim code = "class P {" & vbLf & "  static void Main() {" & vbLf & "    System.IO.File.WriteAllText(@""" & target & """, Ran());" & vbLf & "  }" & vbLf & "}" & vbLf
        Dim boxes As Integer = 0
        Dim ed = Open("P.cs", code, boxes)
        Dim errors = Rows(ed)
        Assert.NotEmpty(errors)
        Assert.StartsWith("3:", errors(0))

        boxes += SetText(ed, code.Replace("Ran()", """ran"""))
        Assert.Empty(Rows(ed))
        fx.Click(ed.ButtonItemRun)
        Assert.Equal("ran", File.ReadAllText(target))
        Assert.Equal(0, boxes)
    End Sub

    ' VB.NET compiles as C# does: a mistake is listed with its line and column, no message box
    ' comes up, and Run runs the program.
    <Fact>
    Public Sub VbIsCheckedAsTypedAndRuns()
        Dim target As String = Path.Combine(dir, "vb.txt")
        Dim line3 = "        System.IO.File.WriteAllText(""" & target & """, Ran())"
        Dim code = "Module Program" & vbLf & "    Sub Main()" & vbLf & line3 & vbLf & "    End Sub" & vbLf & "End Module" & vbLf
        Dim boxes As Integer = 0
        Dim ed = Open("Hello.vb", code, boxes)
        Dim errors = fx.Ui(Function() ed.UserControlErrorList1.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & ":" & i.SubItems(1).Text & ":" & i.SubItems(2).Text).ToList())
        Assert.Single(errors)
        Assert.StartsWith("3:" & (line3.IndexOf("Ran()") + 1) & ":'Ran' is not declared", errors(0))

        boxes += SetText(ed, code.Replace("Ran()", """ran"""))
        Assert.Empty(Rows(ed))
        fx.Click(ed.ButtonItemRun)
        Assert.Equal("ran", File.ReadAllText(target))
        Assert.Equal(0, boxes)
    End Sub

    ' Removing a reference takes it out of the compile: code using it no longer builds.
    <Fact>
    Public Sub RemovedReferenceIsNoLongerCompiledAgainst()
        Dim boxes As Integer = 0
        Dim ed = Open("Forms.cs", "class P { static void Main() { System.Windows.Forms.Application.DoEvents(); } }", boxes)
        Assert.Empty(Rows(ed))
        fx.Ui(Sub()
                  ed.BarStatus.SelectedDockContainerItem = ed.DockContainerItem1
                  ed.ListViewReferences.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "System.Windows.Forms").Selected = True
                  ed.ToolStripButtonRemoveRef.PerformClick()
              End Sub)
        Assert.DoesNotContain("System.Windows.Forms", fx.Ui(Function() ed.ListViewReferences.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()))
        boxes += SetText(ed, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text) & " ")
        Assert.NotEmpty(Rows(ed))
    End Sub

    ' A file given "by File Path" that is not an assembly is refused with the warning and the
    ' references stay as they were.
    <Fact>
    Public Sub FileThatIsNotAnAssemblyIsRefused()
        Dim boxes As Integer = 0
        Dim ed = Open("Refs.cs", "class P { static void Main() { } }", boxes)
        Dim notes As String = Path.Combine(dir, "notes.txt")
        IO.File.WriteAllText(notes, "just text")
        Dim before = fx.Ui(Function() ed.ListViewReferences.Items.Count)
        Dim shown = fx.Answering(Sub() ed.FileToolStripMenuItem.PerformClick(),
                                 Sub(f)
                                     ' The file dialog gets the path typed in and Open; the warning gets OK.
                                     Dim name = AppFixture.AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                     If name Is Nothing Then
                                         f.DialogResult = DialogResult.OK
                                     Else
                                         name.Text = notes
                                         AppFixture.AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                     End If
                                 End Sub)
        ' The file dialog, then the warning (its title is "Error").
        Assert.Equal(2, shown.Count)
        Assert.StartsWith("Error|", shown(1))
        Assert.Equal(before, fx.Ui(Function() ed.ListViewReferences.Items.Count))
    End Sub
    ' A project document has no compiler: editing it shows no message box.
    <Fact>
    Public Sub ProjectModeEditShowsNoMessage()
        Dim ed As EditDotNet = Nothing
        Dim boxes = fx.Answering(Sub()
                                     ed = New EditDotNet(fx.App, EditDotNet.EditorMode.project)
                                     fx.App.CreateNewTab("Project", "", ed, False)
                                     Application.DoEvents()
                                 End Sub, Sub(f) f.Close()).Count
        editors.Add(ed)
        boxes += SetText(ed, "<project />")
        Assert.Equal(0, boxes)
    End Sub
End Class
