Imports System.Reflection

' The C#/VB.NET editor: check-compile as you type into the error list, run in an AppDomain,
' references, and the failure shown when no compiler is there.
Public Class DotNetEditorTests
    Implements IDisposable

    Private ReadOnly forms As New List(Of Form)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In forms
            f.Dispose()
        Next
    End Sub

    Private Function Shown(ByVal mode As EditDotNet.EditorMode) As EditDotNet
        Dim ed As New EditDotNet(Nothing, mode)
        Dim f As New Form With {.Width = 900, .Height = 700}
        ed.Dock = DockStyle.Fill
        f.Controls.Add(ed)
        forms.Add(f)
        f.Show()
        Application.DoEvents()
        Return ed
    End Function

    Private Shared Sub Handler(ByVal o As Object, ByVal name As String)
        o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ' Runs act and closes every message box it shows; returns how many were shown.
    Private Shared Function Answering(ByVal act As Action) As Integer
        Dim shown As Integer = 0
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                   shown += 1
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        act()
        t.Stop()
        Return shown
    End Function

    Private Shared Function Rows(ByVal ed As EditDotNet) As List(Of String)
        Return ed.UserControlErrorList1.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & ":" & i.SubItems(2).Text).ToList()
    End Function

    ' Typing C# compiles it: errors are listed with their line; clean code runs in its own domain.
    <Fact>
    Public Sub CSharpIsCheckedAsTypedAndRuns()
        Dim target As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Dim ed = Shown(EditDotNet.EditorMode.csharp)
        Dim code = "class P {" & vbLf & "  static void Main() {" & vbLf & "    System.IO.File.WriteAllText(@""" & target & """, Ran());" & vbLf & "  }" & vbLf & "}" & vbLf
        ed.SyntaxEditorMain.Document.Text = code
        Application.DoEvents()
        Dim errors = Rows(ed)
        Assert.NotEmpty(errors)
        Assert.StartsWith("3:", errors(0))

        ed.SyntaxEditorMain.Document.Text = code.Replace("Ran()", """ran""")
        Application.DoEvents()
        Assert.Empty(Rows(ed))
        Handler(ed, "ButtonItemRun_Click")
        Assert.Equal("ran", File.ReadAllText(target))
        File.Delete(target)
    End Sub

    ' Removing a reference takes it out of the compile: code using it no longer builds.
    <Fact>
    Public Sub RemovedReferenceIsNoLongerCompiledAgainst()
        Dim ed = Shown(EditDotNet.EditorMode.csharp)
        ed.SyntaxEditorMain.Document.Text = "class P { static void Main() { System.Windows.Forms.Application.DoEvents(); } }"
        Application.DoEvents()
        Assert.Empty(Rows(ed))
        Dim item = ed.ListViewReferences.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "System.Windows.Forms")
        ed.BarStatus.SelectedDockContainerItem = ed.DockContainerItem1
        Application.DoEvents()
        item.Selected = True
        Handler(ed, "ToolStripButtonRemoveRef_Click")
        Assert.DoesNotContain("System.Windows.Forms", ed.ListViewReferences.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        ed.SyntaxEditorMain.Document.Text &= " "
        Application.DoEvents()
        Assert.NotEmpty(Rows(ed))
    End Sub

    ' Without a VB compiler (none under Mono) each check build reports the failure in a message
    ' and lists nothing.
    <Fact>
    Public Sub VbWithoutCompilerReportsTheFailure()
        Dim ed = Shown(EditDotNet.EditorMode.vbnet)
        Dim boxes = Answering(Sub()
                                  ed.SyntaxEditorMain.Document.Text = "Module M" & vbLf & "  Sub Main()" & vbLf & "  End Sub" & vbLf & "End Module" & vbLf
                                  Application.DoEvents()
                              End Sub)
        Assert.Equal(1, boxes)
        Assert.Empty(Rows(ed))
    End Sub
End Class
