Imports System.Reflection
Imports System.Text
Imports DevComponents.DotNetBar
Imports PSP.Components.Editor.EditorBaseControl

' Documents and tabs of the main window: open, new, save, close, move between tabs, recents,
' backups, print, edit commands, find. Each test closes the documents it opened.
<Collection("App")>
Public Class DocumentsTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that failed half-way may leave a question open: it is answered No.
        Answering(Reply(DialogResult.No), Sub()
                                              For Each d In Docs()
                                                  Editor(d).SyntaxEditorMain.Document.Modified = False
                                                  app.BarMainApp.CloseDockTab(d)
                                              Next
                                          End Sub)
        Directory.Delete(dir, True)
    End Sub

    ' The document tabs: those whose panel holds an editor.
    Private Function Docs() As List(Of DockContainerItem)
        Return fx.Ui(Function() app.BarMainApp.Items.OfType(Of DockContainerItem).Where(Function(i) Editor(i) IsNot Nothing).ToList())
    End Function

    Private Shared Function Editor(ByVal tab As DockContainerItem) As UserControlEditorBase
        If tab.Control Is Nothing OrElse tab.Control.Controls.Count = 0 Then Return Nothing
        Return TryCast(tab.Control.Controls(0), UserControlEditorBase)
    End Function

    Private Function Selected() As DockContainerItem
        Return fx.Ui(Function() app.BarMainApp.SelectedDockContainerItem)
    End Function

    Private Function SelectedText() As String
        Return fx.Ui(Function() Editor(app.BarMainApp.SelectedDockContainerItem).SyntaxEditorMain.Document.Text)
    End Function

    ' Clicks a ribbon button or menu item of the main window, as the user does.
    Private Sub Click(ByVal item As Object)
        If TypeOf item Is ToolStripItem Then fx.Ui(Sub() CType(item, ToolStripItem).PerformClick()) Else fx.Click(item)
    End Sub

    ' Presses the mouse button on a ribbon item (as on a recent document's pin).
    Private Sub MouseDownOn(ByVal item As BaseItem)
        fx.Ui(Sub() GetType(BaseItem).GetMethod("RaiseMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(item, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)}))
    End Sub

    ' Runs act on the UI thread and answers each modal window it shows (message box, file or
    ' save-all dialog) with reply; returns their captions.
    Private Function Answering(ByVal reply As Action(Of Form), ByVal act As Action) As List(Of String)
        Return fx.Ui(Function()
                         Dim seen As New Dictionary(Of Form, Integer)
                         Dim t As New Timer With {.Interval = 50}
                         AddHandler t.Tick, Sub()
                                                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                                    If Not seen.ContainsKey(f) Then
                                                        seen(f) = 0
                                                        reply(f)
                                                    Else
                                                        ' One that stays open after the reply is cancelled.
                                                        seen(f) += 1
                                                        If seen(f) = 40 Then f.DialogResult = DialogResult.Cancel
                                                    End If
                                                Next
                                            End Sub
                         t.Start()
                         Try
                             act()
                         Finally
                             t.Dispose()
                         End Try
                         Return seen.Keys.Select(Function(f) f.Text).ToList()
                     End Function)
    End Function

    Private Shared Function Reply(ByVal r As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = r
    End Function

    ' Answers a file dialog: types the name and presses its Open or Save button.
    Friend Shared Function FileName(ByVal name As String, Optional ByVal suggested As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   Dim all As New List(Of Control)
                   Dim walk As Action(Of Control) = Nothing
                   walk = Sub(c)
                              For Each k As Control In c.Controls
                                  all.Add(k)
                                  walk(k)
                              Next
                          End Sub
                   walk(f)
                   Dim box = all.OfType(Of ComboBox).First(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
                   If suggested IsNot Nothing Then suggested.Add(box.Text)
                   If name Is Nothing Then
                       f.DialogResult = DialogResult.Cancel
                   Else
                       box.Text = name
                       all.OfType(Of Button).First(Function(x) x.Text = "Open" OrElse x.Text = "Save").PerformClick()
                   End If
               End Sub
    End Function

    Private Function NewFile(ByVal name As String, ByVal text As String) As String
        Dim f As String = Path.Combine(dir, name)
        File.WriteAllText(f, text)
        Return f
    End Function

    Private Sub Open(ByVal ParamArray files As String())
        fx.Ui(Sub()
                  For Each f In files
                      app.OpenFile(f)
                  Next
              End Sub)
    End Sub

    ' Types text at the caret of the selected document, as the keyboard does.
    Private Sub TypeText(ByVal text As String, Optional ByVal offset As Integer = 0)
        fx.Ui(Sub()
                  Dim ed = Editor(app.BarMainApp.SelectedDockContainerItem).SyntaxEditorMain
                  ed.Caret.Offset = offset
                  ed.SelectedView.InsertText(text)
              End Sub)
    End Sub

    ' Opening a file gives it a tab whose editor follows the extension; opening it again selects
    ' that tab instead of loading a second copy.
    <Fact>
    Public Sub OpenFilePicksTheEditorByExtension()
        Dim kinds As New Dictionary(Of String, Type) From {{"a.ps1", GetType(PSEditorControl)}, {"b.vbs", GetType(VBSEditorControl)},
            {"c.bat", GetType(BATEditorControl)}, {"d.sql", GetType(EditorSQL)}, {"e.xml", GetType(EditXML)}, {"f.htm", GetType(EditHTM)},
            {"g.cs", GetType(EditDotNet)}, {"h.log", GetType(EditorGenericText)}}
        For Each k In kinds
            Dim f As String = NewFile(k.Key, "text of " & k.Key)
            Open(f)
            Dim tab = Selected()
            Assert.Equal(k.Key, tab.Text)
            Assert.IsType(k.Value, Editor(tab))
            Assert.Equal("text of " & k.Key, Editor(tab).SyntaxEditorMain.Document.Text)
            Assert.Equal(f, Editor(tab).SyntaxEditorMain.Document.Filename)
            Assert.False(Editor(tab).SyntaxEditorMain.Document.Modified)
        Next
        ' The lookup ignores case and stray spaces.
        Assert.Empty(Answering(Reply(DialogResult.OK), Sub() app.OpenFile(" " & Path.Combine(dir, "c.bat") & " ")))
        Assert.Equal("c.bat", Selected().Text)
        Assert.Empty(Answering(Reply(DialogResult.OK), Sub() app.OpenFile(Path.Combine(dir, "H.LOG"))))
        Assert.Equal("h.log", Selected().Text)
        Assert.Equal(kinds.Count, Docs().Count)
    End Sub

    ' A missing file is reported and opens nothing; a read-only file opens locked; "*.ext" and
    ' script text open new unsaved documents.
    <Fact>
    Public Sub OpenFileReportsMissingFilesAndOpensTextAndNewKinds()
        Dim captions = Answering(Reply(DialogResult.OK), Sub() app.OpenFile(Path.Combine(dir, "none.ps1")))
        Assert.Equal({"Open File"}, captions)
        Assert.Empty(Docs())

        Dim ro As String = NewFile("ro.ps1", "1")
        File.SetAttributes(ro, FileAttributes.ReadOnly)
        Open(ro)
        Assert.True(Editor(Selected())._readonly)
        File.SetAttributes(ro, FileAttributes.Normal)

        fx.Ui(Sub() app.OpenFile("*.vbs", False, "Script9"))
        Assert.IsType(Of VBSEditorControl)(Editor(Selected()))
        Assert.Equal("Script9", Selected().Text)

        fx.Ui(Sub() app.OpenFile("Get-Date", True, "From text"))
        Dim ed = Editor(Selected())
        Assert.Equal("Get-Date", ed.SyntaxEditorMain.Document.Text)
        Assert.Equal("", ed.SyntaxEditorMain.Document.Filename)
        Assert.True(ed.SyntaxEditorMain.Document.Modified)
    End Sub

    ' Open (ribbon) shows the open dialog and opens what is chosen there.
    <Fact>
    Public Sub OpenButtonOpensTheFileChosenInTheDialog()
        Dim f As String = NewFile("chosen.ps1", "'chosen'")
        Answering(FileName(f), Sub() Click(app.ButtonItemOpen))
        Assert.Equal("chosen.ps1", Selected().Text)
        Assert.Equal("'chosen'", SelectedText())
    End Sub

    ' Open Template starts the dialog in the user's Templates folder.
    <Fact>
    Public Sub OpenTemplatesStartsInTheTemplatesFolder()
        Dim templates As String = CStr(cGetFolder.GetAppFolder(PSP.PermissionCheck.PermissionChecker.FolderType.Templates))
        Assert.True(File.Exists(Path.Combine(templates, "default.ps1")))
        Answering(FileName("default.ps1"), Sub() Click(app.ButtonItemOpenTemplates))
        Assert.Equal(Path.Combine(templates, "default.ps1"), Editor(Selected()).SyntaxEditorMain.Document.Filename)
    End Sub

    ' Each New command creates an untitled document of its kind, filled from its template.
    <Fact>
    Public Sub NewCommandsCreateEachKindOfDocument()
        Dim templates As String = CStr(cGetFolder.GetAppFolder(PSP.PermissionCheck.PermissionChecker.FolderType.Templates))
        Dim kinds As New List(Of Tuple(Of Object, Type, String)) From {
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNew, GetType(PSEditorControl), "default.ps1"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewPSMain, GetType(PSEditorControl), "default.ps1"),
            Tuple.Create(Of Object, Type, String)(app.NewToolStripMenuItem, GetType(PSEditorControl), "default.ps1"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewPSM, GetType(PSEditorControl), "default.psm1"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemPSDNew, GetType(PSEditorControl), ""),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewVBSMain, GetType(VBSEditorControl), ""),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewBatchMain, GetType(BATEditorControl), ""),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewPlainTextMain, GetType(EditorGenericText), ""),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewSQLMain, GetType(EditorSQL), ""),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewXMLMain, GetType(EditXML), "default.xml"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewCMain, GetType(EditDotNet), "default.cs"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewVBMain, GetType(EditDotNet), "default.vb"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewHTMLMain, GetType(EditHTM), "default.htm"),
            Tuple.Create(Of Object, Type, String)(app.ButtonItemNewSnippets, GetType(EditorSnippets), "")}
        For Each k In kinds
            Dim before As Integer = Docs().Count
            ' A new .NET document is checked once it shows; a message the check gives is answered.
            Answering(Reply(DialogResult.OK), Sub()
                                                  Click(k.Item1)
                                                  Application.DoEvents()
                                              End Sub)
            Assert.Equal(before + 1, Docs().Count)
            Dim ed = Editor(Selected())
            Assert.IsType(k.Item2, ed)
            Assert.StartsWith("Untitled", Selected().Text)
            Assert.Equal("", ed.SyntaxEditorMain.Document.Filename)
            If k.Item3 <> "" Then Assert.Equal(File.ReadAllText(Path.Combine(templates, k.Item3)).Replace(vbCrLf, vbLf), ed.SyntaxEditorMain.Document.Text.Replace(vbCrLf, vbLf))
        Next
        ' The manifest comes from the module manifest snippet; a new snippet from default.snippet.
        Assert.Contains("ModuleVersion", Editor(Docs()(4)).SyntaxEditorMain.Document.Text)
        Assert.Contains("# The code of the snippet", Editor(Docs().Last()).SyntaxEditorMain.Document.Text)
        ' Choosing the "new" tab makes a new script and selects it.
        Dim count As Integer = Docs().Count
        fx.Ui(Sub() app.BarMainApp.SelectedDockContainerItem = app.newtab)
        Assert.Equal(count + 1, Docs().Count)
        Assert.IsType(Of PSEditorControl)(Editor(Selected()))
    End Sub

    ' The start page's New Script and New Module create untitled documents from their templates;
    ' a recent file listed there opens.
    <Fact>
    Public Sub StartPageCreatesDocumentsAndOpensRecentFiles()
        Dim templates As String = CStr(cGetFolder.GetAppFolder(PSP.PermissionCheck.PermissionChecker.FolderType.Templates))
        Dim page = app.UserControlStartPage1
        For Each k In {Tuple.Create(page.ButtonItemNewPS1, "default.ps1"), Tuple.Create(page.ButtonItemNewPSM, "default.psm1")}
            Click(k.Item1)
            Assert.StartsWith("Untitled", Selected().Text)
            Assert.Equal(File.ReadAllText(Path.Combine(templates, k.Item2)).Replace(vbCrLf, vbLf), SelectedText().Replace(vbCrLf, vbLf))
        Next
        Dim f As String = NewFile("start.ps1", "'from the start page'")
        Open(f)
        fx.Ui(Sub() app.BarMainApp.CloseDockTab(Selected()))
        Click(fx.Ui(Function() page.ItemPanelRecent.Items.Cast(Of BaseItem).First(Function(i) CStr(i.Tag) = f)))
        Assert.Equal("start.ps1", Selected().Text)
    End Sub

    ' Files dropped on the tab strip open when their kind is one the program edits.
    <Fact>
    Public Sub DroppedFilesOpenWhenTheProgramEditsTheirKind()
        Dim files = {NewFile("drop.ps1", "1"), NewFile("drop.exe", "MZ"), NewFile("drop.txt", "2")}
        fx.Ui(Sub()
                  Dim strip = app.BarMainApp.Controls.OfType(Of TabStrip).First()
                  Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                  GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(strip, {e})
              End Sub)
        Assert.Equal({"drop.ps1", "drop.txt"}, Docs().Select(Function(d) d.Text))
    End Sub

    ' Another instance hands file names over the "PowerShellPlusEditor" channel: the existing ones
    ' open here.
    <Fact>
    Public Sub FilesHandedOverByAnotherInstanceOpen()
        Dim a As String = NewFile("sent1.ps1", "1")
        Dim b As String = NewFile("sent2.ps1", "2")
        Dim channel As String = Path.Combine(Path.GetTempPath(), "PSP.IPC.PowerShellPlusEditor")
        Directory.CreateDirectory(channel)
        fx.Ui(Sub()
                  ' As the other instance writes it: its process id, then the tab-separated names.
                  File.WriteAllText(Path.Combine(channel, Date.Now.Ticks & "-test.msg"), "1" & vbLf & a & vbTab & Path.Combine(dir, "gone.ps1") & vbTab & b)
                  ' The listener's next poll (run now, so that no other running copy of the
                  ' program takes the message first).
                  Dim listener As Object = GetType(PSPlusApp).GetField("_copyData", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app)
                  listener.GetType().GetMethod("_timer_Tick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(listener, {Nothing, EventArgs.Empty})
              End Sub)
        Assert.Equal({"sent1.ps1", "sent2.ps1"}, Docs().Select(Function(d) d.Text))
    End Sub

    ' Save writes the document to its file and clears the modified mark; a failed save says why.
    <Fact>
    Public Sub SaveWritesTheFileAndReportsFailures()
        Dim f As String = NewFile("save.ps1", "b")
        Open(f)
        TypeText("a")
        Assert.Equal("save.ps1*", Selected().Text)
        Click(app.ButtonItemSaveFile)
        Assert.Equal("ab", File.ReadAllText(f))
        Assert.Equal("save.ps1", Selected().Text)
        Assert.False(Editor(Selected()).SyntaxEditorMain.Document.Modified)
        Assert.Equal(f, fx.Ui(Function() app.ButDoc1.Tag))

        File.Delete(f)
        Directory.CreateDirectory(f)
        TypeText("c")
        Dim captions = Answering(Reply(DialogResult.OK), Sub() Click(app.ButtonItemSaveFile))
        Assert.Single(captions)
        Assert.True(Editor(Selected()).SyntaxEditorMain.Document.Modified)
        Directory.Delete(f)
    End Sub

    ' Save As writes to the file chosen in the dialog and renames the tab; an untitled document
    ' suggests its tab name, and cancelling saves nothing.
    <Fact>
    Public Sub SaveAsWritesTheChosenFile()
        Dim f As String = NewFile("old.ps1", "x")
        Open(f)
        TypeText("y")
        Dim target As String = Path.Combine(dir, "new.ps1")
        Answering(FileName(target), Sub() Click(app.ButtonItemSavetoFile))
        Assert.Equal("yx", File.ReadAllText(target))
        Assert.Equal("x", File.ReadAllText(f))
        Assert.Equal("new.ps1", Selected().Text)
        Assert.Equal(target, Editor(Selected()).SyntaxEditorMain.Document.Filename)

        Click(app.ButtonItemNew)
        TypeText("z")
        Dim name As String = Selected().Text
        Dim suggested As New List(Of String)
        Answering(FileName(Nothing, suggested), Sub() Click(app.ButtonItemSavetoFile))
        Assert.Equal(name.TrimEnd("*"c), suggested.Single())
        Assert.True(Editor(Selected()).SyntaxEditorMain.Document.Modified)
    End Sub

    ' Save All lists the modified documents: Yes saves them all, Cancel none; with nothing
    ' modified no dialog shows; a failed save is no success.
    <Fact>
    Public Sub SaveAllSavesEveryModifiedDocument()
        Dim a As String = NewFile("all1.ps1", "1")
        Dim b As String = NewFile("all2.txt", "2")
        Open(a)
        TypeText("a")
        Open(b)
        TypeText("b")
        Dim listed As New List(Of Integer)
        Dim result As Boolean = False
        Answering(Sub(f)
                      listed.Add(f.Controls.Find("ListView1", True).OfType(Of ListView).Single().Items.Count)
                      f.DialogResult = DialogResult.Cancel
                  End Sub, Sub() result = app.SaveAllDocuments(False))
        Assert.Equal({2}, listed)
        Assert.False(result)
        Assert.Equal("1", File.ReadAllText(a))

        Answering(Reply(DialogResult.Yes), Sub() Click(app.ButtonItemSaveAll))
        Assert.Equal("a1", File.ReadAllText(a))
        Assert.Equal("b2", File.ReadAllText(b))
        Assert.Empty(Answering(Reply(DialogResult.Cancel), Sub() result = app.SaveAllDocuments(False)))
        Assert.True(result)

        ' A save that fails makes the result False (so an exit stops there).
        File.Delete(b)
        Directory.CreateDirectory(b)
        TypeText("c")
        Answering(Reply(DialogResult.Yes), Sub() result = app.SaveAllDocuments(False))
        Assert.False(result)
    End Sub

    ' Closing a modified document asks first: Cancel keeps it, No drops the changes, Yes saves
    ' them; the document's backup goes with it. The console tab does not close.
    <Fact>
    Public Sub ClosingAModifiedDocumentAsksToSave()
        Dim f As String = NewFile("close.ps1", "1")
        Open(f)
        TypeText("2")
        Dim backup As String = Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Backup), "close.ps1")
        File.WriteAllText(backup, "21")
        Assert.Equal({"Document changed"}, Answering(Reply(DialogResult.Cancel), Sub() Click(app.ButtonItemClose)))
        Assert.Single(Docs())
        Assert.True(File.Exists(backup))
        Answering(Reply(DialogResult.No), Sub() Click(app.ButtonItemClose))
        Assert.Empty(Docs())
        Assert.Equal("1", File.ReadAllText(f))
        Assert.False(File.Exists(backup))

        Open(f)
        TypeText("3")
        Answering(Reply(DialogResult.Yes), Sub() Click(app.ButtonItemClose))
        Assert.Empty(Docs())
        Assert.Equal("31", File.ReadAllText(f))

        Click(app.ButtonItemShowConsole)
        Click(app.ButtonItemClose)
        Assert.Same(app.DockContainerItemConsole, Selected())
        Assert.True(app.DockContainerItemConsole.Visible)
    End Sub

    ' Close all but this keeps the selected document, unsaved changes included; close all except
    ' console closes the rest.
    <Fact>
    Public Sub CloseAllCommandsKeepTheConsole()
        Open(NewFile("k1.ps1", "1"), NewFile("k2.ps1", "2"), NewFile("k3.ps1", "3"))
        fx.Ui(Sub() app.SelectBarTabName("k2.ps1"))
        Click(app.CloseAllButThisAndTheConsoleToolStripMenuItem)
        Assert.Equal({"k2.ps1"}, Docs().Select(Function(d) d.Text))
        Assert.Equal("k2.ps1", Selected().Text)
        Open(NewFile("k4.ps1", "4"))
        TypeText("x")
        fx.Ui(Sub() app.SelectBarTabName("k2.ps1"))
        TypeText("y")
        ' No closes the others unsaved; the selected document keeps its changes.
        Answering(Reply(DialogResult.No), Sub() Click(app.CloseAllButThisAndTheConsoleToolStripMenuItem))
        Assert.Equal({"k2.ps1*"}, Docs().Select(Function(d) d.Text))
        Assert.True(fx.Ui(Function() Editor(Selected()).SyntaxEditorMain.Document.Modified))
        Answering(Reply(DialogResult.No), Sub() Click(app.CloseAllExceptForConsoleToolStripMenuItem))
        Assert.Empty(Docs())
        Assert.Same(app.DockContainerItemConsole, Selected())
        Assert.True(fx.Ui(Function() app.DockContainerItemConsole.Visible AndAlso app.BarMainApp.Items.Contains(app.newtab)))
    End Sub

    ' Next/previous tab walk the visible tabs and wrap at the "new" tab; tabs are also found and
    ' removed by name (a name no tab has removes none).
    <Fact>
    Public Sub TabsAreWalkedAndFoundByName()
        Open(NewFile("m1.ps1", "1"), NewFile("m2.ps1", "2"))
        Dim sub1 As String = Path.Combine(dir, "sub")
        Directory.CreateDirectory(sub1)
        File.WriteAllText(Path.Combine(sub1, "m1.ps1"), "3")
        Open(Path.Combine(sub1, "m1.ps1"))
        Click(app.ButtonItemShowConsole)
        Dim visible = fx.Ui(Function() app.BarMainApp.Items.OfType(Of DockContainerItem).Where(Function(i) i.Visible AndAlso i IsNot app.newtab).ToList())
        For i As Integer = 1 To visible.Count - 1
            Click(app.ButtonItemTabRight)
            Assert.Same(visible(i), Selected())
        Next
        Click(app.ButtonItemTabRight)
        Assert.Same(app.DockContainerItemConsole, Selected())
        Click(app.ButtonItemTabLeft)
        Assert.Same(app.DockContainerItemConsole, Selected())
        fx.Ui(Sub() app.SelectBarTab(app.BarMainApp.Items.IndexOf(visible.Last())))
        Click(app.ButtonItemTabLeft)
        Assert.Same(visible(visible.Count - 2), Selected())

        fx.Ui(Sub() app.SelectBarTabName("m1.ps1"))
        Assert.Equal(Path.Combine(dir, "m1.ps1"), Editor(Selected()).SyntaxEditorMain.Document.Filename)
        fx.Ui(Sub() app.NextMatchingTab("m1.ps1"))
        Assert.Equal(Path.Combine(sub1, "m1.ps1"), Editor(Selected()).SyntaxEditorMain.Document.Filename)
        fx.Ui(Sub() app.DeleteBarTabName("m2.ps1"))
        Assert.Equal({"m1.ps1", "m1.ps1"}, Docs().Select(Function(d) d.Text))
        Assert.Same(app.DockContainerItemConsole, Selected())
        fx.Ui(Sub() app.SelectBarTabName("m1.ps1"))
        fx.Ui(Sub() app.DeleteBarTabName("none.ps1"))
        Assert.Equal({"m1.ps1", "m1.ps1"}, Docs().Select(Function(d) d.Text))
    End Sub

    ' The tab menu copies the full path (the tab name when untitled) and reloads from disk,
    ' asking first when there are unsaved changes.
    <Fact>
    Public Sub TabMenuCopiesThePathAndReloadsFromDisk()
        Dim f As String = NewFile("menu.ps1", "one")
        Open(f)
        Click(app.FullFilenameToClipboardToolStripMenuItem)
        Assert.Equal(f, fx.Ui(Function() Clipboard.GetText()))
        File.WriteAllText(f, "two")
        Click(app.ReloadFromDiskToolStripMenuItem)
        Assert.Equal("two", SelectedText())

        File.WriteAllText(f, "three")
        TypeText("x")
        Assert.Equal({"Reload from Disk"}, Answering(Reply(DialogResult.No), Sub() Click(app.ReloadFromDiskToolStripMenuItem)))
        Assert.Equal("xtwo", SelectedText())
        Answering(Reply(DialogResult.Yes), Sub() Click(app.ReloadFromDiskToolStripMenuItem))
        Assert.Equal("three", SelectedText())

        Click(app.ButtonItemNew)
        Dim name As String = Selected().Text
        Click(app.FullFilenameToClipboardToolStripMenuItem)
        Assert.Equal(name, fx.Ui(Function() Clipboard.GetText()))
    End Sub

    ' Opened files go to the top of the recent list (recents.xml), pinned entries keep their
    ' place and survive Clear, and a recent entry opens its file.
    <Fact>
    Public Sub RecentDocumentsArePinnedClearedAndOpened()
        Dim recents As String = app._recentsfile
        Click(app.ButtonItemClear)
        Dim a As String = NewFile("r1.ps1", "1"), b As String = NewFile("r2.ps1", "2"), c As String = NewFile("r3.ps1", "3")
        Open(a, b)
        Assert.Equal({b, a}, RecentPaths(recents))
        MouseDownOn(app.lockbut2)
        Open(c)
        Assert.Equal({c, a, b}, RecentPaths(recents))
        Open(b)
        Assert.Equal({c, a, b}, RecentPaths(recents))
        Assert.Equal(3, fx.Ui(Function() app.UserControlStartPage1.ItemPanelRecent.Items.Count))

        Click(app.ButtonItemClear)
        Assert.Equal({a}, RecentPaths(recents))
        fx.Ui(Sub() app.BarMainApp.CloseDockTab(Docs().First(Function(d) d.Text = "r1.ps1")))
        Click(app.ButDoc1)
        Assert.Equal("r1.ps1", Selected().Text)
        MouseDownOn(app.lockbut1)
        Click(app.ButtonItemClear)
        Assert.Empty(RecentPaths(recents))
        ' An entry stored as a bare file name stands for that file in the program's folder, also
        ' when the working folder is another one.
        Dim bare As String = Path.Combine(dir, "bare.xml"), cwd As String = Environment.CurrentDirectory
        File.WriteAllText(bare, "<NewDataSet><recents><path>PSP.exe</path><lock>False</lock></recents></NewDataSet>")
        Environment.CurrentDirectory = dir
        fx.Ui(Sub() app.UserControlStartPage1.InitRecents(bare))
        Environment.CurrentDirectory = cwd
        Dim shown = fx.Ui(Function() app.UserControlStartPage1.ItemPanelRecent.Items.Cast(Of BaseItem).Select(Function(i) CStr(i.Tag)).ToArray())
        fx.Ui(Sub() app.UserControlStartPage1.InitRecents(recents))
        Assert.Equal({Path.Combine(PSP.PermissionCheck.PermissionChecker.public_appfolder, "PSP.exe")}, shown)
    End Sub

    Private Shared Function RecentPaths(ByVal recents As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(recents)
        If ds.Tables.Count = 0 Then Return {}
        Return ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("path"))).ToArray()
    End Function

    ' At exit the open files are listed in lastopened.xml; at the next start they open again.
    <Fact>
    Public Sub LastOpenedDocumentsOpenAgain()
        Dim a As String = NewFile("l1.ps1", "1"), b As String = NewFile("l2.txt", "2")
        Open(a, b)
        Click(app.ButtonItemNew)
        fx.Ui(Sub() app.SaveLastOpened())
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings), "lastopened.xml"))
        Assert.Equal({a, b}, ds.Tables("lastopened").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("path"))))
        Dispose()
        Directory.CreateDirectory(dir)
        File.WriteAllText(a, "1")
        File.WriteAllText(b, "2")
        fx.Ui(Sub() app.InitLastOpened())
        Assert.Equal({"l1.ps1", "l2.txt"}, Docs().Select(Function(d) d.Text))
    End Sub

    ' The auto-save timer writes modified documents to the Backup folder (untitled ones under a
    ' new name); a backup opens as a recovered, unsaved document.
    <Fact>
    Public Sub AutoSaveWritesBackupsThatOpenAsRecoveredDocuments()
        Dim backupDir As String = PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Backup)
        For Each old In Directory.GetFiles(backupDir)
            File.Delete(old)
        Next
        Open(NewFile("auto.ps1", "1"), NewFile("kept.ps1", "k"))
        Click(app.ButtonItemNew)
        TypeText("untitled text")
        Dim untitled As String = SelectedText()
        Click(app.ButtonItemNew)
        fx.Ui(Sub() Editor(app.BarMainApp.SelectedDockContainerItem).SyntaxEditorMain.Document.Text = "  ")
        fx.Ui(Sub() app.SelectBarTabName("auto.ps1"))
        TypeText("0")
        ' The timer's next tick, brought forward.
        Dim timer As Integer() = fx.Ui(Function() New Integer() {app.TimerAutoSave.Interval, CInt(app.TimerAutoSave.Enabled)})
        fx.Ui(Sub()
                  app.TimerAutoSave.Interval = 100
                  app.TimerAutoSave.Enabled = True
              End Sub)
        Assert.True(AppFixture.Within(20, Function() Directory.GetFiles(backupDir).Length = 2))
        fx.Ui(Sub()
                  app.TimerAutoSave.Interval = timer(0)
                  app.TimerAutoSave.Enabled = CBool(timer(1))
              End Sub)
        Dim saved = Directory.GetFiles(backupDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal).ToList()
        Assert.Equal(2, saved.Count)
        Assert.Equal("auto.ps1", saved(0))
        Assert.Matches("^\{[0-9a-f-]{36}\}\.ps1$", saved(1))
        Assert.Equal("01", File.ReadAllText(Path.Combine(backupDir, "auto.ps1")))
        Assert.Equal(untitled.Replace(vbCrLf, vbLf), File.ReadAllText(Path.Combine(backupDir, saved(1))).Replace(vbCrLf, vbLf))

        ' The start reopens each backup as a recovered document.
        Dim count As Integer = Docs().Count
        fx.Ui(Sub()
                  app.OpenFile(Path.Combine(backupDir, "auto.ps1"), True)
                  app.OpenFile(Path.Combine(backupDir, saved(1)), True)
              End Sub)
        Dim tabs = Docs().Skip(count).ToList()
        Assert.Equal("autosave_auto.ps1", tabs(0).Text.TrimEnd("*"c))
        Assert.StartsWith("autosave_Untitled", tabs(1).Text)
        Assert.Contains("Automatically recovered backup file.", tabs(1).Tooltip)
        Assert.StartsWith("untitled text", Editor(tabs(1)).SyntaxEditorMain.Document.Text)
        Assert.Equal("", Editor(tabs(1)).SyntaxEditorMain.Document.Filename)
        Assert.True(Editor(tabs(1)).SyntaxEditorMain.Document.Modified)
        For Each old In Directory.GetFiles(backupDir)
            File.Delete(old)
        Next
    End Sub

    ' Printing titles the page with the file name (untitled documents as Untitled) and numbers the
    ' lines; print preview shows the preview window.
    <Fact>
    Public Sub PrintTitlesThePageAndPreviewShows()
        Open(NewFile("Print.ps1", "1"))
        fx.Ui(Sub() app.PrintCurrentDoc())
        Assert.StartsWith("print.ps1 ", fx.Ui(Function() app._activeEdit.PrintSettings.DocumentTitle))
        Assert.True(fx.Ui(Function() app._activeEdit.PrintSettings.LineNumberMarginVisible))
        Click(app.ButtonItemNew)
        fx.Ui(Sub() app.PrintCurrentDoc())
        Assert.StartsWith("Untitled - ", fx.Ui(Function() app._activeEdit.PrintSettings.DocumentTitle))
        ' Without a printer Mono's preview reports so in a message box, and draws the preview again
        ' (with a new message box) when that closes after the preview's own closing: the preview
        ' is let go of its document first.
        Dim shown As New List(Of Type)
        Answering(Sub(f)
                      shown.Add(f.GetType())
                      If TypeOf f Is PrintPreviewDialog Then CType(f, PrintPreviewDialog).Document = Nothing
                      f.DialogResult = DialogResult.Cancel
                  End Sub, Sub() Click(app.Button_PrintMenu_PrintPreview))
        Assert.Equal(GetType(PrintPreviewDialog), shown(0))
    End Sub

    ' Undo/redo, cut, copy and paste act on the selected document.
    <Fact>
    Public Sub UndoRedoCutCopyPasteActOnTheDocument()
        Open(NewFile("edit.ps1", "abc"))
        TypeText("X")
        Click(app.ButtonItemUndo)
        Assert.Equal("abc", SelectedText())
        Click(app.ButtonItemRedo)
        Assert.Equal("Xabc", SelectedText())
        fx.Ui(Sub()
                  app._activeEdit.Focus()
                  app._activeEdit.SelectedView.Selection.SelectRange(1, 2)
              End Sub)
        Click(app.ButtonItemCopy)
        Assert.Equal("ab", fx.Ui(Function() Clipboard.GetText()))
        Click(app.ButtonItemCut)
        Assert.Equal("Xc", SelectedText())
        fx.Ui(Sub() app._activeEdit.Caret.Offset = 2)
        Click(app.ButtonItemPaste)
        Assert.Equal("Xcab", SelectedText())
    End Sub

    ' Find/Replace opens on the word at the caret; Replace All replaces in the document, or in
    ' every open document.
    <Fact>
    Public Sub ReplaceAllInTheDocumentAndInAllOpenDocuments()
        Open(NewFile("r2.ps1", "foo"), NewFile("r1.ps1", "foo bar foo"))
        Click(app.ButtonItemReplace)
        Dim form = UserControlEditorBase.findReplaceForm
        Assert.Equal("foo", fx.Ui(Function() form.cbFind2.Text))
        Assert.Same(form.tabReplace, fx.Ui(Function() form.tabControl.SelectedTab))
        fx.Ui(Sub() Field(form, "cbReplace1").Text = "baz")
        Dim captions = Answering(Reply(DialogResult.OK), Sub() CType(Field(form, "cmdReplaceAll"), Button).PerformClick())
        Assert.Single(captions)
        Assert.Equal("baz bar baz", SelectedText())
        fx.Ui(Sub() form.cbFind2.Text = "ba")
        fx.Ui(Sub() Field(form, "cbReplace1").Text = "qu")
        Answering(Reply(DialogResult.OK), Sub() CType(Field(form, "cmdReplaceInAllOpenDocs"), Button).PerformClick())
        Assert.Equal({"foo", "quz qur quz"}, Docs().Select(Function(d) Editor(d).SyntaxEditorMain.Document.Text))
        fx.Ui(Sub() form.Hide())
    End Sub

    Private Shared Function Field(ByVal o As Object, ByVal name As String) As Control
        Return CType(o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), Control)
    End Function

    ' Find in Files lists each hit in the files of a folder in the Find Results window; a hit
    ' opens its file at the match.
    <Fact>
    Public Sub FindInFilesListsHitsThatOpenTheirFile()
        Dim a As String = NewFile("fa.ps1", "x" & vbCrLf & "y foo")
        Dim b As String = NewFile("fb.txt", "foo foo")
        NewFile("fc.bin", "foo")
        ' The Find Results window the search shows is hidden again afterwards, if it was hidden.
        Dim shown As Boolean = fx.Ui(Function() app.ButtonItemFindResultsView.Checked)
        Try
            Click(app.ButtonItemFindInFiles)
            Dim form = UserControlEditorBase.findReplaceForm
            Assert.Same(form.tabFindInFiles, fx.Ui(Function() form.tabControl.SelectedTab))
            fx.Ui(Sub()
                      form.cbFind3.Text = "foo"
                      form.txtStartPath.Text = dir
                      Field(form, "cbFilters").Text = "*.*"
                      CType(Field(form, "cmdFindAll"), Button).PerformClick()
                  End Sub)
            Dim rows = fx.Ui(Function() app.UserControlFindResults1.lstFindResults.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList())
            Assert.Equal({" Find all 'foo', Subfolders, Filters = *.*", "   " & a & "(2):y foo", "   " & b & "(1):foo foo", "   " & b & "(1):foo foo", "   Matching Lines: 3"}, rows)
            Assert.True(fx.Ui(Function() app.ButtonItemFindResultsView.Checked))

            Dim results = app.UserControlFindResults1
            fx.Ui(Sub() results.lstFindResults.Items(1).Selected = True)
            fx.Ui(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(results.lstFindResults, {EventArgs.Empty}))
            Assert.Equal("fa.ps1", Selected().Text)
            Assert.Equal("foo", fx.Ui(Function() app._activeEdit.SelectedView.SelectedText))
            Assert.Equal(1, fx.Ui(Function() app._activeEdit.Caret.DocumentPosition.Line))
            Click(results.ButtonItemLeft)
            Assert.True(fx.Ui(Function() results.lstFindResults.Items(3).Selected))
        Finally
            If Not shown Then fx.Ui(Sub() app.ToggleBar(app.UserControlFindResults1, False))
        End Try
    End Sub

    ' Tabs to Spaces replaces each tab by the configured number of spaces; Format indents the
    ' script (and converts tabs when that is set).
    <Fact>
    Public Sub FormatAndTabsToSpaces()
        Dim spaces As Integer = 4
        Dim convert As Boolean = fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs))
        fx.Ui(Sub() UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorSpaces, spaces, 1, 9))
        fx.Ui(Sub() UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorSpaces, 3))
        Open(NewFile("fmt.ps1", vbTab & "x"))
        Click(app.ButtonItemTabtoSpace)
        Assert.Equal("   x", SelectedText())

        Open(NewFile("fmt2.ps1", "if ($a) {" & vbCrLf & "x" & vbCrLf & "}"))
        fx.Ui(Sub() UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs, True))
        Click(app.ButtonItemFormat)
        Assert.Contains(vbLf & "   x", SelectedText())
        fx.Ui(Sub()
                  UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorSpaces, spaces)
                  UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs, convert)
              End Sub)
    End Sub

    ' Font opens the font dialog on the stored editor font; the chosen font goes to the editor
    ' and into the settings.
    <Fact>
    Public Sub FontChosenGoesToTheEditorAndTheSettings()
        Dim face As String = fx.Ui(Function() UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace))
        Dim oldSize As Integer = 12, oldStyle As Integer = 0
        fx.Ui(Sub()
                  UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, oldSize, 6, 30)
                  UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, oldStyle, 0, 16)
              End Sub)
        Open(NewFile("font.ps1", "1"))
        Answering(Sub(f)
                      Dim lists = f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control).Concat({c})).OfType(Of ListBox).ToList()
                      lists.First(Function(l) l.Items.Contains("Bold")).SelectedItem = "Bold"
                      lists.First(Function(l) l.Items.Contains("16")).SelectedItem = "16"
                      f.Controls.Cast(Of Control).OfType(Of Button).First(Function(x) x.Text = "OK").PerformClick()
                  End Sub, Sub() Click(app.ButtonItemFont))
        Dim font = fx.Ui(Function() app._activeEdit.Font)
        Assert.Equal(16.0F, font.Size)
        Assert.Equal(font.FontFamily.Name, fx.Ui(Function() UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace)))
        Dim size As Integer, style As Integer
        fx.Ui(Sub()
                  UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, size, 6, 30)
                  UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, style, 0, 16)
              End Sub)
        Assert.Equal(16, size)
        Assert.Equal(CInt(Drawing.FontStyle.Bold), style)
        fx.Ui(Sub()
                  UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EditorFontFace, face)
                  UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, oldSize)
                  UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, oldStyle)
              End Sub)
    End Sub

    ' Exit first offers to save modified documents; cancelling that keeps the program running.
    <Fact>
    Public Sub ExitCancelledAtTheSavePromptKeepsRunning()
        ' Closing the window stops the first start's cache build at its next step (to run again at
        ' the next start): the build is let end first, so that this session keeps its cache.
        Assert.True(AppFixture.Within(300, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        Open(NewFile("exit.ps1", "1"))
        TypeText("2")
        Answering(Reply(DialogResult.Cancel), Sub() Click(app.ButtonItemExit))
        Assert.True(fx.Ui(Function() app.Visible AndAlso Not GlobalVars._isExiting))
        Assert.Single(Docs())
    End Sub

    ' Opening and saving keep a file's encoding: DetectEncoding reads it from the byte order mark.
    <Fact>
    Public Sub DetectEncodingReadsTheByteOrderMark()
        Dim cases As New List(Of KeyValuePair(Of Encoding, Byte())) From {
            New KeyValuePair(Of Encoding, Byte())(Encoding.UTF8, {&HEF, &HBB, &HBF, &H41}),
            New KeyValuePair(Of Encoding, Byte())(Encoding.Unicode, {&HFF, &HFE, &H41, 0}),
            New KeyValuePair(Of Encoding, Byte())(Encoding.BigEndianUnicode, {&HFE, &HFF, 0, &H41}),
            New KeyValuePair(Of Encoding, Byte())(Encoding.UTF32, {&HFF, &HFE, 0, 0, &H41, 0, 0, 0}),
            New KeyValuePair(Of Encoding, Byte())(New UTF32Encoding(True, True), {0, 0, &HFE, &HFF, 0, 0, 0, &H41})}
        For Each c In cases
            Dim f As String = Path.Combine(dir, c.Key.WebName & ".ps1")
            File.WriteAllBytes(f, c.Value)
            Dim found As Encoding = PSP.GlobalData.DetectEncoding(f)
            Assert.Equal(c.Key.WebName, found.WebName)
            ' What is written back in that encoding reads as the same text.
            Assert.Equal("A", found.GetString(c.Value, found.GetPreamble().Length, c.Value.Length - found.GetPreamble().Length))
        Next
        ' No mark, or a missing file, falls back to the system code page.
        Assert.Same(Encoding.Default, PSP.GlobalData.DetectEncoding(NewFile("plain.ps1", "AB")))
        Assert.Same(Encoding.Default, PSP.GlobalData.DetectEncoding(Path.Combine(dir, "missing.ps1")))
    End Sub

End Class
