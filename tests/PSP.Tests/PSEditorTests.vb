Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports ActiproSoftware.SyntaxEditor

' The PowerShell editor's editing jobs, on scripts opened in the main window: its ribbon items,
' its context menu, keys and mouse clicks in the editor.
<Collection("App")>
Public Class PSEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.CloseScripts(dir)
        Directory.Delete(dir, True)
    End Sub

    Private Function Open(ByVal name As String, ByVal text As String) As PSEditorControl
        Return fx.OpenScript(Path.Combine(dir, name), text)
    End Function

    Private Function Text(ByVal ed As PSEditorControl) As String
        Return fx.Ui(Function() ed.SyntaxEditorMain.Document.Text)
    End Function

    Private Sub SelectRange(ByVal ed As PSEditorControl, ByVal first As Integer, ByVal last As Integer)
        fx.Ui(Sub() ed.SyntaxEditorMain.SelectedView.Selection.SelectRange(first, last - first))
    End Sub

    ' Runs act on the UI thread and answers the message boxes it shows; returns their captions.
    Private Function Answering(ByVal answer As DialogResult, ByVal act As Action) As List(Of String)
        Return fx.Ui(Function()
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
                     End Function)
    End Function

    ' The line shown on a row of the editor (rows count from 0 at the top).
    Private Function LineOnRow(ByVal ed As PSEditorControl, ByVal row As Integer) As Integer
        Return fx.Ui(Function()
                         Dim h As Integer = ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(0).Height
                         Return ed.SyntaxEditorMain.HitTest(New Point(ed.SyntaxEditorMain.Width \ 2, row * h + h \ 2)).DocumentLine.Index
                     End Function)
    End Function

    ' Comment: one line gets "# ", a multi-line selection a <# #> block; uncomment undoes both.
    <Fact>
    Public Sub CommentAndUncommentLinesAndBlocks()
        Dim ed = Open("comment.ps1", "a" & vbLf & "b" & vbLf & "c" & vbLf)
        fx.Click(ed.ButtonItem14)
        Assert.Equal("# a" & vbLf & "b" & vbLf & "c" & vbLf, Text(ed))
        fx.Click(ed.ButtonItem20)
        Assert.Equal("a" & vbLf & "b" & vbLf & "c" & vbLf, Text(ed))

        SelectRange(ed, 0, 3)
        fx.Click(ed.ButtonItem14)
        Dim block = "<#" & vbLf & "a" & vbLf & "b" & vbLf & "#>" & vbLf
        Assert.StartsWith(block, Text(ed))
        SelectRange(ed, 0, block.Length)
        fx.Ui(Sub() ed.UncommentToolStripMenuItem.PerformClick())
        Assert.StartsWith("a" & vbLf & "b" & vbLf, Text(ed))
        Assert.DoesNotContain("#", Text(ed))
    End Sub

    ' Indent and outdent shift each selected line by one tab.
    <Fact>
    Public Sub IndentAndOutdentSelectedLines()
        Dim ed = Open("indent.ps1", "a" & vbLf & "b" & vbLf & "c")
        SelectRange(ed, 0, 3)
        fx.Ui(Sub() ed.IncreaseLineIndentToolStripMenuItem.PerformClick())
        Assert.Equal(vbTab & "a" & vbLf & vbTab & "b" & vbLf & "c", Text(ed))
        fx.Click(ed.ButtonItem23)
        Assert.Equal("a" & vbLf & "b" & vbLf & "c", Text(ed))
    End Sub

    ' A function shows a fold marker; a click on it hides the function's body, another shows it.
    <Fact>
    Public Sub AFunctionFoldsAndUnfoldsAtItsMarker()
        Dim ed = Open("fold.ps1", "function Get-Fold {" & vbLf & "    1" & vbLf & "    2" & vbLf & "}" & vbLf & "Get-Fold" & vbLf)
        Dim marker = fx.Ui(Function()
                               Dim h As Integer = ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(0).Height
                               Return Enumerable.Range(0, 120).Select(Function(x) New Point(x, h \ 2)).Where(Function(p) ed.SyntaxEditorMain.HitTest(p).Target = SyntaxEditorHitTestTarget.OutliningIndicator).ToList()
                           End Function)
        Assert.NotEmpty(marker)
        Dim node = fx.Ui(Function() ed.SyntaxEditorMain.Document.Outlining.RootNode(0))
        Assert.Equal(1, LineOnRow(ed, 1))

        fx.ClickAt(ed, MouseButtons.Left, marker(0))
        Assert.False(fx.Ui(Function() node.Expanded))
        Assert.Equal(4, LineOnRow(ed, 1))
        fx.ClickAt(ed, MouseButtons.Left, marker(0))
        Assert.True(fx.Ui(Function() node.Expanded))
        Assert.Equal(1, LineOnRow(ed, 1))
    End Sub

    ' The outlining menu collapses and expands the #region nodes only, or every node.
    <Fact>
    Public Sub OutliningMenuCollapsesRegionsOrEveryNode()
        Dim ed = Open("regions.ps1", "#region Setup" & vbLf & "$a = 1" & vbLf & "#endregion" & vbLf & "function F {" & vbLf & "  1" & vbLf & "}" & vbLf)
        Dim root = fx.Ui(Function() ed.SyntaxEditorMain.Document.Outlining.RootNode)
        Assert.Equal(2, fx.Ui(Function() root.Count))
        fx.Ui(Sub() ed.CollapseAllRegionToolStripMenuItem.PerformClick())
        Assert.Equal({False, True}, fx.Ui(Function() {root(0).Expanded, root(1).Expanded}))
        Assert.True(fx.Ui(Function() ed.ExpandAllRegionToolStripMenuItem.Enabled))
        fx.Ui(Sub() ed.ExpandAllRegionToolStripMenuItem.PerformClick())
        Assert.True(fx.Ui(Function() root(0).Expanded))
        fx.Ui(Sub() ed.CollapseAllOutliningToolStripMenuItem.PerformClick())
        Assert.Equal({False, False}, fx.Ui(Function() {root(0).Expanded, root(1).Expanded}))
        fx.Ui(Sub() ed.ExpandAllOutliningToolStripMenuItem.PerformClick())
        Assert.Equal({True, True}, fx.Ui(Function() {root(0).Expanded, root(1).Expanded}))
    End Sub

    ' The function drop-down lists functions with their nesting path and line; picking one moves the caret.
    <Fact>
    Public Sub FunctionDropDownListsAndJumpsToFunctions()
        Dim ed = Open("functions.ps1", "$x = 1" & vbLf & "function Outer {" & vbLf & "  function Inner {" & vbLf & "  }" & vbLf & "}" & vbLf & "function Last { }" & vbLf)
        Dim names = fx.Ui(Function()
                              GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ed.ComboBoxEx1, {EventArgs.Empty})
                              ed.ComboBoxEx1.DroppedDown = False
                              Dim l As New List(Of String)
                              For Each it In ed.ComboBoxEx1.Items
                                  l.Add(it.Text)
                              Next
                              l.Sort(StringComparer.Ordinal)
                              Return l
                          End Function)
        Assert.Equal(New String() {"Last [Line:6]", "Outer -> Inner [Line:3]", "Outer [Line:2]"}, names.ToArray())
        fx.Ui(Sub()
                  ed.ComboBoxEx1.Focus()
                  ed.ComboBoxEx1.SelectedIndex = ed.ComboBoxEx1.FindStringExact("Outer -> Inner [Line:3]")
              End Sub)
        Assert.Equal(2, fx.Ui(Function() ed.SyntaxEditorMain.Caret.DocumentPosition.Line))
    End Sub

    ' With the caret on a line, the drop-down shows the innermost function around it: the outer
    ' one again once a nested function has closed.
    <Fact>
    Public Sub FunctionDropDownShowsTheFunctionAroundTheCaret()
        Dim ed = Open("around.ps1", "$x = 1" & vbLf & "function Outer {" & vbLf & "  function Inner {" & vbLf & "  }" & vbLf & "  1" & vbLf & "}" & vbLf)
        Dim shown = Function(line As Integer) fx.Ui(Function()
                                                        ed.FunctionList()
                                                        ed.SyntaxEditorMain.Caret.Offset = ed.SyntaxEditorMain.Document.Lines(line).StartOffset
                                                        Return ed.ComboBoxEx1.Text
                                                    End Function)
        Assert.Equal("Outer [Line:2]", shown(4))
        Assert.Equal("Outer -> Inner [Line:3]", shown(2))
    End Sub

    ' A script with a missing } gets its error mark where the block opens and a row in the shown
    ' error list, also after a line was run in the console; closing the block clears both.
    <Fact>
    Public Sub AMissingBraceIsMarkedAndListed()
        fx.TypeLine("1 + 1")
        Dim ed = Open("brace.ps1", "function Get-Brace {" & vbLf & "    1" & vbLf)
        Assert.True(AppFixture.Within(20, Function() fx.Ui(Function() ed.ErrorLayer.Count > 0)))
        Assert.Equal(0, fx.Ui(Function() ed.SyntaxEditorMain.Document.OffsetToPosition(ed.ErrorLayer(0).TextRange.StartOffset).Line))
        Assert.Equal({"1", "Missing closing '}'"}, fx.Ui(Function() New String() {ed.UserControlErrorList1.errorsListViewEX.Items(0).Text, ed.UserControlErrorList1.errorsListViewEX.Items(0).SubItems(2).Text.Substring(0, 19)}))
        Assert.True(fx.Ui(Function() ed.BarStatus.Visible AndAlso ed.UserControlErrorList1.errorsListViewEX.Visible))
        ' The mark is drawn: red in the character cell it covers.
        Assert.True(fx.Ui(Function()
                              Dim cell = ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(ed.ErrorLayer(0).TextRange.StartOffset)
                              Using bmp As New Bitmap(ed.SyntaxEditorMain.Width, ed.SyntaxEditorMain.Height)
                                  ed.SyntaxEditorMain.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                                  For x = cell.Left To cell.Right - 1
                                      For y = cell.Top To cell.Bottom - 1
                                          Dim c = bmp.GetPixel(x, y)
                                          If c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60 Then Return True
                                      Next
                                  Next
                              End Using
                              Return False
                          End Function))

        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = ed.SyntaxEditorMain.Document.Length
                  ed.SyntaxEditorMain.SelectedView.InsertText("}")
                  ed.SyntaxEditorMain.Caret.Offset = 0
              End Sub)
        Assert.True(AppFixture.Within(20, Function() fx.Ui(Function() ed.ErrorLayer.Count = 0 AndAlso ed.UserControlErrorList1.errorsListViewEX.Items.Count = 0)))
    End Sub

    ''' <summary>Enter at the offset with "Correct syntax errors automatically" on (the setting is put back).</summary>
    Private Sub PressEnterCorrecting(ByVal ed As PSEditorControl, ByVal offset As Integer)
        Dim correct As Boolean = fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors))
        fx.Ui(Sub() UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors, True))
        Try
            fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = offset)
            fx.PressKey(ed, Keys.Enter)
        Finally
            fx.Ui(Sub() UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors, correct))
        End Try
    End Sub

    ' With syntax errors corrected on Enter, a block left open gets its } right below its line;
    ' the code on the next line stays whole.
    <Fact>
    Public Sub EnterClosesAnOpenBlockBelowItsLine()
        Dim ed = Open("close.ps1", "if ($a) {" & vbLf & "Write-Output 'done'")
        PressEnterCorrecting(ed, 9)
        Assert.Matches("^if \(\$a\) \{\n[\t\n]*\}\n\s*Write-Output 'done'$", Text(ed))
    End Sub

    ' A correction on Enter that does not mend the error is taken back whole: a switch without
    ' clauses gets only the Enter's own line break, no blank lines left behind.
    <Fact>
    Public Sub EnterTakesBackACorrectionThatDoesNotHelp()
        Dim ed = Open("switch.ps1", "switch ($a) {}")
        PressEnterCorrecting(ed, 14)
        Assert.Equal("switch ($a) {}" & vbLf, Text(ed))
    End Sub

    ' A right click on selected text opens the editor's menu with Copy, Cut and Run Selection
    ' offered, and the selection kept for them.
    <Fact>
    Public Sub RightClickOnASelectionOffersCopyAndRunSelection()
        Dim ed = Open("menu.ps1", "Write-Output 'menu'" & vbLf)
        SelectRange(ed, 0, 12)
        Dim pt = fx.Ui(Function() ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(4).Location + New Size(2, 2))
        fx.ClickAt(ed, MouseButtons.Right, pt)
        Try
            Assert.True(fx.Ui(Function() ed.ContextMenuStrip1.Visible))
            Assert.True(fx.Ui(Function() ed.CopyToolStripMenuItem.Enabled AndAlso ed.CutToolStripMenuItem.Enabled AndAlso ed.CopyAsHTMLSourceToolStripMenuItem.Enabled AndAlso ed.RunSelectionToolStripMenuItem.Enabled))
            Assert.Equal("Write-Output", fx.Ui(Function() ed.SyntaxEditorMain.SelectedView.SelectedText))
        Finally
            fx.Ui(Sub() ed.ContextMenuStrip1.Close())
        End Try
    End Sub

    ' Bookmarks and collapsed nodes are kept per file when its tab closes and come back on open.
    <Fact>
    Public Sub ClosingATabKeepsItsBookmarksAndFolds()
        Dim f = Path.Combine(dir, "settings.ps1")
        Dim ed = fx.OpenScript(f, "$a = 1" & vbLf & "function F {" & vbLf & "  1" & vbLf & "}" & vbLf)
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = 2
                  ed.ToolStripMenuItemToggleBookmark.PerformClick()
                  ed.CollapseAllOutliningToolStripMenuItem.PerformClick()
              End Sub)
        fx.CloseScripts(dir)
        fx.Ui(Sub() fx.App.OpenFile(f))
        ed = fx.Ui(Function() fx.App.GetEditorForPath(f))
        Assert.True(fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(0).LineIndicators.Contains(BookmarkLineIndicator.DefaultName)))
        Assert.False(fx.Ui(Function() ed.SyntaxEditorMain.Document.Outlining.RootNode(0).Expanded))
    End Sub

    ' Copy as HTML puts the selection (or the whole script) on the clipboard as coloured HTML.
    <Fact>
    Public Sub CopyAsHtmlPutsColouredHtmlOnTheClipboard()
        Dim ed = Open("html.ps1", "$name = 1" & vbLf & "# note" & vbLf)
        SelectRange(ed, 0, 5)
        Dim html = fx.Ui(Function()
                             ed.CopyAsHTMLSourceToolStripMenuItem.PerformClick()
                             Return Clipboard.GetText()
                         End Function)
        Assert.StartsWith("<pre>", html)
        Assert.Contains("$name", html)
        Assert.DoesNotContain("note", html)
        SelectRange(ed, 0, 0)
        Assert.Contains("note", fx.Ui(Function()
                                          ed.CopyAsHTMLSourceToolStripMenuItem.PerformClick()
                                          Return Clipboard.GetText()
                                      End Function))
    End Sub

    ' Dropping files that the editor does not open inserts their paths, quoted when one has a space.
    <Fact>
    Public Sub DroppedFilesInsertTheirPaths()
        Dim ed = Open("drop.ps1", "")
        Dim data As New DataObject(DataFormats.FileDrop, New String() {"/tmp/a b.bin", "/tmp/c.dat"})
        Dim drop As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
        fx.Ui(Sub() GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ed.SyntaxEditorMain, New Object() {drop}))
        Assert.Equal("'/tmp/a b.bin" & vbLf & "/tmp/c.dat'", Text(ed))
    End Sub

    ' Signing refuses scripts it cannot sign before any certificate is looked up.
    <Fact>
    Public Sub SigningRefusesTooShortOrBigEndianScripts()
        GlobalVars.certSignature = ""
        Dim ed = Open("short.ps1", "ls")
        Assert.Equal(New String() {"Code Signing"}, Answering(DialogResult.OK, Sub() fx.Click(ed.ButtonItemSignScript)).ToArray())
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "Get-ChildItem"
                  ed.Encoding = System.Text.Encoding.BigEndianUnicode
              End Sub)
        Assert.Equal(New String() {"Code Signing"}, Answering(DialogResult.OK, Sub() fx.Click(ed.ButtonItemSignScript)).ToArray())
        Assert.Equal("", GlobalVars.certSignature)
        Assert.Equal("Get-ChildItem", Text(ed))
    End Sub
End Class
