' The library, snippet and e-mail jobs that end in the main window's console or editor.
<Collection("App")>
Public Class ScriptLibraryAppTests
    Implements IDisposable

    Private ReadOnly _app As AppFixture
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal app As AppFixture)
        _app = app
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _app.Ui(Sub() SharingTests.StopAnswering())
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(30)
        While Not condition() AndAlso Date.Now < until
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Opens a set holding the given one-liner and embedded script in the program's library; returns its pane.</summary>
    Private Function OpenSet(ByVal oneLiner As String, ByVal script As String) As PSP.TreeViewSelector
        Dim setfile As String = Path.Combine(folder, "Run.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Run""><One-Liner Name=""Line""><Content><![CDATA[" & oneLiner & "]]></Content></One-Liner><EmbeddedScript Name=""Script""><Content><![CDATA[" & script & "]]></Content></EmbeddedScript></TreeView>")
        Return _app.Ui(Function()
                           _app.App.QuickClickLibrary.LoadNewPane(setfile, "Run", "Run")
                           Return _app.App.QuickClickLibrary.NavSelectedPanel()
                       End Function)
    End Function

    ''' <summary>Marks the editor's document unchanged (so closing the program asks nothing) and returns its text.</summary>
    Private Shared Function Unmodified(ByVal editor As PSP.UserControlEditorBase) As String
        editor.SyntaxEditorMain.Document.Modified = False
        Return editor.SyntaxEditorMain.Document.Text
    End Function

    ' Job: find a library entry. The Find strip's text box takes the words, and its Search
    ' button selects the first entry that holds them.
    <Fact>
    Public Sub FindStripSelectsTheEntryThatHoldsTheWords()
        Dim tvs = OpenSet("Get-Date", "Get-Location")
        Dim box = tvs.ToolStripTextBox1.TextBox
        Assert.True(_app.Ui(Function() box.Parent Is AppFixture.Tool(tvs.ToolStripTextBox1).Owner AndAlso box.Width > 0))
        _app.Ui(Sub() box.Text = "location")
        Dim asked = _app.Ui(Function() RemoteTests.Answer(Sub() AppFixture.Tool(tvs.ToolStripButton9).PerformClick(), Sub(f) f.DialogResult = DialogResult.No))
        Assert.Equal({"Search"}, asked.ToArray())
        Assert.Equal("Script", _app.Ui(Function() tvs.TreeView1.SelectedNode.Text))
    End Sub

    ' Job: run a library entry in the console (the pane's Execute button).
    <Fact>
    Public Sub LibraryEntryRunsInTheConsole()
        Dim tvs = OpenSet("'qc' + (6 * 7)", "1")
        _app.Ui(Sub()
                    tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(0)
                    ScriptLibraryTests.CallPrivate(tvs, "ToolStripButtonLocal_Click", Nothing, EventArgs.Empty)
                End Sub)
        WaitFor(Function() _app.ConsoleText.Contains("qc42"))
        Assert.Contains("qc42", _app.ConsoleText)
    End Sub

    ' Job: put a library entry into an editor tab (Copy to Editor) to edit it there.
    <Fact>
    Public Sub LibraryScriptOpensInAnEditorTab()
        Dim tvs = OpenSet("1", "Get-Date; Get-Location")
        Dim text As String = _app.Ui(Function()
                                         tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(1)
                                         ScriptLibraryTests.CallPrivate(tvs, "CopyToEditorToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                                         Return _app.App._ActiveEditor.SyntaxEditorMain.Document.Text
                                     End Function)
        Assert.Equal("Get-Date; Get-Location", text)
    End Sub

    ' Job: insert a snippet from the snippet window (double-click) into the editor.
    <Fact>
    Public Sub DoubleClickedSnippetIsInsertedIntoTheEditor()
        Dim mine As String = Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser), "EditorSnippets", "AppTests")
        Directory.CreateDirectory(mine)
        File.WriteAllText(Path.Combine(mine, "hello.snippet"), "<?xml version=""1.0"" encoding=""utf-8""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>Hello</Title></Header><Snippet><Code Language=""PowerShell""><![CDATA[Write-Output 'hello snippet']]></Code></Snippet></CodeSnippet></CodeSnippets>")
        Dim text As String = _app.Ui(Function()
                                         Dim fv = _app.App.UserControlSnippets.FolderView1
                                         _app.App.UserControlSnippets.LoadSnippet()
                                         Dim node = fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Nodes("AppTests").Nodes("Hello")
                                         ScriptLibraryTests.CallPrivate(fv, "TreeView1_NodeMouseDoubleClick", fv.TreeView1, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 2, 0, 0))
                                         Return Unmodified(_app.App._ActiveEditor)
                                     End Function)
        Assert.Contains("Write-Output 'hello snippet'", text)
    End Sub

    ' Job: e-mail the current script (ribbon button): the editor's text goes to the address typed in.
    <Fact>
    Public Sub EmailedScriptReachesTheMailServer()
        Dim port As Integer
        Dim received = SharingTests.SmtpOnce(port)
        Dim mailer = PSP.GlobalVars.SMTPProvider
        PSP.GlobalVars.SMTPProvider = New PSP.NotificationProvider With {.ServerName = "127.0.0.1", .Port = port, .SenderEmailAddress = "me@example.org", .Timeout = 10}
        Try
            _app.Ui(Sub()
                        _app.App.LoadTextInEditor("Get-Service -Name 'mailme'")
                        SharingTests.Answer(Sub(f) CType(f, PSP.FormInputBox).TextBoxInput.Text = "you@example.org", DialogResult.OK)
                        ScriptLibraryTests.CallPrivate(_app.App, "ButtonItemEmailScript_Click", Nothing, EventArgs.Empty)
                        Unmodified(_app.App._ActiveEditor)
                    End Sub)
            Assert.True(received.Wait(10000))
            Assert.Contains("RCPT TO:<you@example.org>", received.Result)
            Assert.Contains("Get-Service -Name 'mailme'", received.Result)
        Finally
            PSP.GlobalVars.SMTPProvider = mailer
        End Try
    End Sub
    ' Job: the script object model's solution sets ($psplus.SolutionSets): a set added from the
    ' console becomes the current one, can be saved as a copy, and is not added twice.
    <Fact>
    Public Sub ObjectModelAddsAndSavesSolutionSets()
        Dim setfile As String = Path.Combine(folder, "Api.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Api Set""><One-Liner Name=""Line""><Content><![CDATA[Get-Date]]></Content></One-Liner></TreeView>")
        _app.TypeLine("$psplus.SolutionSets.AddExisting('" & setfile & "')")
        Assert.StartsWith("Api Set", _app.TypeLine("$psplus.SolutionSets.CurrentSolutionSet.Name"))
        Dim copy As String = Path.Combine(folder, "Copy.xml")
        _app.TypeLine("$psplus.SolutionSets.CurrentSolutionSet.SaveAs('" & copy & "')")
        Assert.Contains("<![CDATA[Get-Date]]>", File.ReadAllText(copy))
        Assert.Contains("already loaded", _app.TypeLine("$psplus.SolutionSets.AddExisting('" & setfile & "')").Replace(vbCrLf, ""))
    End Sub
End Class
