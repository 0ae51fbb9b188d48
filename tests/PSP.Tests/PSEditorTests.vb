Imports System.Reflection
Imports ActiproSoftware.SyntaxEditor

' The PowerShell editor's jobs that work on an editor of its own, without the main window.
Public Class PSEditorTests
    Implements IDisposable

    Private ReadOnly forms As New List(Of Form)

    Public Sub New()
        ' No debugger session is running while these editors stand alone.
        PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.inactive
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In forms
            f.Dispose()
        Next
    End Sub

    Private Function NewEditor(text As String, Optional filename As String = "") As PSEditorControl
        Dim f As New Form()
        forms.Add(f)
        Dim ed As New PSEditorControl(Nothing, filename = "")
        ed.Dock = DockStyle.Fill
        f.Controls.Add(ed)
        f.Show()
        ed.SyntaxEditorMain.Document.Filename = filename
        ed.SyntaxEditorMain.Document.Text = text
        ed.SyntaxEditorMain.Caret.Offset = 0
        Return ed
    End Function

    ' Runs a private event handler of the editor as its menu item or button would.
    Private Shared Sub Handler(o As Object, name As String, Optional e As EventArgs = Nothing)
        o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, New Object() {Nothing, If(e, EventArgs.Empty)})
    End Sub

    ' Runs act and answers every message box it shows; returns their captions.
    Private Shared Function Answering(answer As DialogResult, act As Action) As List(Of String)
        Dim captions As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                   captions.Add(f.Text)
                                   f.DialogResult = answer
                               Next
                           End Sub
        t.Start()
        act()
        t.Stop()
        Return captions
    End Function

    Private Shared Sub SelectRange(ed As PSEditorControl, first As Integer, last As Integer)
        ed.SyntaxEditorMain.SelectedView.Selection.SelectRange(first, last - first)
    End Sub

    ' Comment: one line gets "# ", a multi-line selection a <# #> block; uncomment undoes both.
    <Fact>
    Public Sub CommentAndUncommentLinesAndBlocks()
        Dim ed = NewEditor("a" & vbLf & "b" & vbLf & "c" & vbLf)
        Handler(ed, "ButtonItem14_Click_1")
        Assert.Equal("# a" & vbLf & "b" & vbLf & "c" & vbLf, ed.SyntaxEditorMain.Document.Text)
        Handler(ed, "ButtonItem20_Click_4")
        Assert.Equal("a" & vbLf & "b" & vbLf & "c" & vbLf, ed.SyntaxEditorMain.Document.Text)

        SelectRange(ed, 0, 3)
        Handler(ed, "ButtonItem14_Click_1")
        Dim block = "<#" & vbLf & "a" & vbLf & "b" & vbLf & "#>" & vbLf
        Assert.StartsWith(block, ed.SyntaxEditorMain.Document.Text)
        SelectRange(ed, 0, block.Length)
        Handler(ed, "UncommentToolStripMenuItem_Click")
        Assert.StartsWith("a" & vbLf & "b" & vbLf, ed.SyntaxEditorMain.Document.Text)
        Assert.DoesNotContain("#", ed.SyntaxEditorMain.Document.Text)
    End Sub

    ' Indent and outdent shift each selected line by one tab.
    <Fact>
    Public Sub IndentAndOutdentSelectedLines()
        Dim ed = NewEditor("a" & vbLf & "b" & vbLf & "c")
        SelectRange(ed, 0, 3)
        Handler(ed, "IncreaseLineIndentToolStripMenuItem_Click")
        Assert.Equal(vbTab & "a" & vbLf & vbTab & "b" & vbLf & "c", ed.SyntaxEditorMain.Document.Text)
        Handler(ed, "ButtonItem23_Click_1")
        Assert.Equal("a" & vbLf & "b" & vbLf & "c", ed.SyntaxEditorMain.Document.Text)
    End Sub

    ' Collapse/expand all regions touches only #region nodes; collapse/expand all outlining every node.
    <Fact>
    Public Sub CollapseAndExpandRegionsAndOutlining()
        Dim ed = NewEditor("#region Setup" & vbLf & "$a = 1" & vbLf & "#endregion" & vbLf & "function F {" & vbLf & "  1" & vbLf & "}" & vbLf)
        Dim root = ed.SyntaxEditorMain.Document.Outlining.RootNode
        Assert.Equal(2, root.Count)
        Handler(ed, "CollapseAllRegionToolStripMenuItem_Click")
        Assert.False(root(0).Expanded)
        Assert.True(root(1).Expanded)
        Assert.True(ed.ExpandAllRegionToolStripMenuItem.Enabled)
        Handler(ed, "ExpandAllRegionToolStripMenuItem_Click")
        Assert.True(root(0).Expanded)
        Handler(ed, "CollapseAllOutliningToolStripMenuItem_Click")
        Assert.False(root(0).Expanded Or root(1).Expanded)
        Handler(ed, "ExpandAllOutliningToolStripMenuItem_Click")
        Assert.True(root(0).Expanded And root(1).Expanded)
    End Sub

    ' The function drop-down lists functions with their nesting path and line; picking one moves the caret.
    <Fact>
    Public Sub FunctionDropDownListsAndJumpsToFunctions()
        Dim ed = NewEditor("$x = 1" & vbLf & "function Outer {" & vbLf & "  function Inner {" & vbLf & "  }" & vbLf & "}" & vbLf & "function Last { }" & vbLf)
        Handler(ed, "ComboBoxEx1_Click")
        ed.ComboBoxEx1.DroppedDown = False
        Dim names As New List(Of String)
        For Each it In ed.ComboBoxEx1.Items
            names.Add(it.Text)
        Next
        names.Sort(StringComparer.Ordinal)
        Assert.Equal(New String() {"Last [Line:6]", "Outer -> Inner [Line:3]", "Outer [Line:2]"}, names.ToArray())
        ed.ComboBoxEx1.Focus()
        ed.ComboBoxEx1.SelectedIndex = ed.ComboBoxEx1.FindStringExact("Outer -> Inner [Line:3]")
        Assert.Equal(2, ed.SyntaxEditorMain.Caret.DocumentPosition.Line)
    End Sub

    ' Syntax check lists the parser's errors and marks them; fixing the script clears both.
    <Fact>
    Public Sub SyntaxCheckListsAndMarksErrors()
        If UserSettingValues._settings Is Nothing Then UserSettingValues.LoadUserSettings("Default", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        Dim ed = NewEditor("$a = 1" & vbLf & "if ($a { 1 }" & vbLf)
        ed.SyntaxCheckToolStripMenuItem.Checked = True
        Assert.True(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SyntaxCheckOnOff))
        ed.DoSyntaxCheck()
        Application.DoEvents()
        Dim items = ed.UserControlErrorList1.errorsListViewEX.Items
        Assert.True(items.Count > 0)
        Assert.Equal("2", items(0).Text)
        Assert.True(ed.ErrorLayer.Count > 0)
        Assert.True(ed.ErrorLayer(0).TextRange.StartOffset >= 7)

        ed.SyntaxEditorMain.Document.Text = "$a = 1" & vbLf & "if ($a) { 1 }" & vbLf
        ed.DoSyntaxCheck()
        Application.DoEvents()
        Assert.Equal(0, items.Count)
        Assert.Equal(0, ed.ErrorLayer.Count)
    End Sub

    ' Bookmarks and collapsed regions are kept per file in the editor database and come back on open.
    <Fact>
    Public Sub DocumentSettingsAreSavedAndRestored()
        Dim db = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
        PSP.Components.CodeExpansion.Database.LoadEditorDatabase(db)
        Dim script = Path.Combine(Path.GetTempPath(), "psed-settings.ps1")
        Dim text = "$a = 1" & vbLf & "function F {" & vbLf & "  1" & vbLf & "}" & vbLf
        Dim ed = NewEditor(text, script)
        ed.SyntaxEditorMain.Document.LineIndicators.Add(New BookmarkLineIndicator(), 2)
        ed.SyntaxEditorMain.Document.Outlining.RootNode(0).Expanded = False
        ed.SaveDocuemntSetting()

        Dim ed2 = NewEditor(text, script)
        ed2.LoadDocumentSetting()
        Assert.True(ed2.SyntaxEditorMain.Document.Lines(2).LineIndicators.Contains(BookmarkLineIndicator.DefaultName))
        Assert.False(ed2.SyntaxEditorMain.Document.Outlining.RootNode(0).Expanded)
        PSP.Components.CodeExpansion.Database.SaveEditorDatabase(db)
        Assert.True(New FileInfo(db).Length > 0)
        File.Delete(db)
    End Sub

    ' Copy as HTML puts the selection (or the whole script) on the clipboard as coloured HTML.
    <Fact>
    Public Sub CopyAsHtmlPutsColouredHtmlOnTheClipboard()
        Dim ed = NewEditor("$name = 1" & vbLf & "# note" & vbLf)
        SelectRange(ed, 0, 5)
        Handler(ed, "CopyAsHTMLSourceToolStripMenuItem_Click")
        Dim html = Clipboard.GetText()
        Assert.StartsWith("<pre>", html)
        Assert.Contains("$name", html)
        Assert.DoesNotContain("note", html)
        SelectRange(ed, 0, 0)
        Handler(ed, "CopyAsHTMLSourceToolStripMenuItem_Click")
        Assert.Contains("note", Clipboard.GetText())
    End Sub

    ' Dropping files that the editor does not open inserts their paths, quoted when one has a space.
    <Fact>
    Public Sub DroppedFilesInsertTheirPaths()
        Dim ed = NewEditor("")
        Dim data As New DataObject(DataFormats.FileDrop, New String() {"/tmp/a b.bin", "/tmp/c.dat"})
        Dim drop As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ed.SyntaxEditorMain, New Object() {drop})
        Assert.Equal("'/tmp/a b.bin" & vbLf & "/tmp/c.dat'", ed.SyntaxEditorMain.Document.Text)
    End Sub

    ' A snippet file from the library is inserted at the caret.
    <Fact>
    Public Sub InsertSnippetFileAtCaret()
        Dim snip = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".snippet")
        IO.File.WriteAllText(snip, "<?xml version=""1.0""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>t</Title></Header><Snippet><Code Language=""PowerShell""><![CDATA[Get-Date]]></Code></Snippet></CodeSnippet></CodeSnippets>")
        Dim ed = NewEditor("$d = " & vbLf)
        ed.SyntaxEditorMain.Caret.Offset = 5
        ed.InsertSnippetFile(snip)
        File.Delete(snip)
        Assert.Equal("$d = Get-Date" & vbLf, ed.SyntaxEditorMain.Document.Text)
    End Sub

    ' Signing refuses scripts it cannot sign before any certificate is looked up.
    <Fact>
    Public Sub SigningRefusesTooShortOrBigEndianScripts()
        GlobalVars.certSignature = ""
        Dim ed = NewEditor("ls")
        Assert.Equal(New String() {"Code Signing"}, Answering(DialogResult.OK, Sub() Handler(ed, "ButtonItem14_Click")).ToArray())
        ed.SyntaxEditorMain.Document.Text = "Get-ChildItem"
        ed.Encoding = Text.Encoding.BigEndianUnicode
        Assert.Equal(New String() {"Code Signing"}, Answering(DialogResult.OK, Sub() Handler(ed, "ButtonItem14_Click")).ToArray())
        Assert.Equal("", GlobalVars.certSignature)
        Assert.Equal("Get-ChildItem", ed.SyntaxEditorMain.Document.Text)
    End Sub
End Class
