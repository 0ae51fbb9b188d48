Imports System.Reflection
Imports DevComponents.DotNetBar
Imports PSP.ST.Components

' Layout and appearance of the main window: tool windows, layouts, dock layout file, theme and
' tint, mini mode, opacity and always-on-top, the ribbon and the document tabs at the window's
' normal size, the start page's news. Each test puts back what it changed.
<Collection("App")>
Public Class LayoutTests
    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
    End Sub

    ' Runs a private method of the window on the UI thread, as the program does at that point.
    Private Sub Method(ByVal name As String, ParamArray args As Object())
        fx.Ui(Sub() GetType(PSPlusApp).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(app, args))
    End Sub

    Private Shared Function Tool(ByVal item As BaseItem) As ToolStripItem
        Return AppFixture.Tool(item)
    End Function

    ' The groups of a ribbon panel that reach past its right edge.
    Private Function Outside(ByVal panel As RibbonPanel) As List(Of String)
        Return fx.Ui(Function() panel.Controls.OfType(Of RibbonBar)().Where(Function(b) b.Visible AndAlso b.Right > panel.ClientSize.Width).Select(Function(b) b.Text).ToList())
    End Function

    ' The tool windows with their View buttons.
    Private Function Views() As List(Of Tuple(Of String, Control, ButtonItem))
        Return New List(Of Tuple(Of String, Control, ButtonItem)) From {
            Tuple.Create("Library", CType(app.QuickClickLibrary, Control), app.ButtonItemLibraryView),
            Tuple.Create("Snippets", CType(app.UserControlSnippets, Control), app.ButtonItemSnippetsView),
            Tuple.Create("Source Control", CType(app.UserControlFileSCC1, Control), app.ButtonItemSourceControlView),
            Tuple.Create("Remoting", CType(app.UserControlRemote, Control), app.ButtonItemRemotingView),
            Tuple.Create("Find Results", CType(app.UserControlFindResults1, Control), app.ButtonItemFindResultsView),
            Tuple.Create("History", CType(app.UserControlCommandHistory, Control), app.ButtonItemHistoryView),
            Tuple.Create("Variables", CType(app.UserControlVar, Control), app.ButtonItemVariablesView),
            Tuple.Create("System Explorer", CType(app.SystemExplorer, Control), app.ButtonItemSystemExplorerView),
            Tuple.Create("Call Stack", CType(app.UserControlCallStack1, Control), app.ButtonItemCallStackView),
            Tuple.Create("Breakpoints", CType(app.UserControlBreakpoint1, Control), app.ButtonItemBreakpointsView),
            Tuple.Create("Bookmarks", CType(app.UserControlBookmark1, Control), app.ButtonItemBookmarksView)}
    End Function

    Private Shared Function Shown(ByVal c As Control) As Boolean
        Dim item = CType(c.Parent, PanelDockContainer).DockContainerItem
        Return item.Visible AndAlso CType(c.Parent.Parent, Bar).Visible
    End Function

    Private Function Snapshot() As Dictionary(Of Control, Boolean)
        Return fx.Ui(Function() Views().ToDictionary(Function(v) v.Item2, Function(v) CType(v.Item2.Parent, PanelDockContainer).DockContainerItem.Visible))
    End Function

    Private Sub Restore(ByVal before As Dictionary(Of Control, Boolean))
        fx.Ui(Sub()
                  For Each v In before
                      app.ToggleBar(v.Key, v.Value)
                  Next
              End Sub)
    End Sub

    Private Function Setting(ByVal field As UserSettingValues.settingprops) As Integer
        Return fx.Ui(Function()
                         Dim v As Integer = -1
                         UserSettingValues.GetUserSettingNumeric(field, v, 0, 255)
                         Return v
                     End Function)
    End Function

    ' A click on the console's check box flips its check mark and then raises its Click.
    Private Sub ClickCheckBox(ByVal box As CheckBoxItem)
        fx.Ui(Sub() box.Checked = Not box.Checked)
        fx.Click(box)
    End Sub

    ' Each View button shows or hides its tool window, following the check mark its click
    ' flips; the console button also keeps its state for the next start. The buttons follow the
    ' windows again when the layout timer runs after a change of layout.
    <Fact>
    Public Sub ViewButtonsShowAndHideTheirToolWindows()
        Dim before = Snapshot()
        For Each v In Views()
            fx.Ui(Sub()
                      app.ToggleBar(v.Item2, True)
                      v.Item3.Checked = True
                  End Sub)
            fx.Click(v.Item3)
            Assert.False(fx.Ui(Function() CType(v.Item2.Parent, PanelDockContainer).DockContainerItem.Visible), v.Item1)
            fx.Click(v.Item3)
            Assert.True(fx.Ui(Function() Shown(v.Item2)), v.Item1)
        Next
        Dim consoleButton = CType(GetType(PSPlusApp).GetProperty("ButtonItemConsole", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), CheckBoxItem)
        Dim consoleWas As Boolean = fx.Ui(Function() consoleButton.Checked)
        fx.Ui(Sub() consoleButton.Checked = True)
        ClickCheckBox(consoleButton)
        Assert.False(fx.Ui(Function() CType(app.PanelConsoleM.Parent, PanelDockContainer).DockContainerItem.Visible))
        Assert.False(fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState)))
        ClickCheckBox(consoleButton)
        Assert.True(fx.Ui(Function() Shown(app.PanelConsoleM)))
        Assert.True(fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState)))

        fx.Ui(Sub()
                  app.ToggleBar(app.UserControlVar, False)
                  app.consolesizeTimer.Enabled = True
              End Sub)
        Dim until As Date = Date.Now.AddSeconds(10)
        While fx.Ui(Function() app.consolesizeTimer.Enabled) AndAlso Date.Now < until
            Threading.Thread.Sleep(100)
        End While
        Assert.False(fx.Ui(Function() app.ButtonItemVariablesView.Checked))
        Assert.True(fx.Ui(Function() app.ButtonItemLibraryView.Checked))
        Restore(before)
        fx.Ui(Sub() consoleButton.Checked = Not consoleWas)
        ClickCheckBox(consoleButton)
    End Sub

    ' The start page button shows or hides the Getting Started tab and remembers that choice.
    <Fact>
    Public Sub StartPageButtonShowsOrHidesGettingStarted()
        Dim was As Boolean = fx.Ui(Function() app.DockContainerItemGettingStarted.Visible)
        For Each expected In {Not was, was}
            fx.Click(app.ButtonItemStartPage)
            Assert.Equal(expected, fx.Ui(Function() app.DockContainerItemGettingStarted.Visible))
            Assert.Equal(expected, fx.Ui(Function() app.ButtonItemStartPage.Checked))
            Assert.Equal(expected, fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.OpenHelpAutomatically)))
            If expected Then Assert.Same(app.DockContainerItemGettingStarted, fx.Ui(Function() app.BarMainApp.SelectedDockContainerItem))
        Next
        fx.Click(app.ButtonItemShowConsole)
    End Sub

    ' Basic layout keeps only the library and System Explorer; advanced shows every tool window.
    <Fact>
    Public Sub BasicAndAdvancedLayouts()
        Dim before = Snapshot()
        fx.Click(app.ButtonItemBasicLayout)
        Dim basic = Snapshot()
        Assert.True(basic(app.QuickClickLibrary) AndAlso basic(app.SystemExplorer))
        Assert.Equal(2, basic.Values.Where(Function(v) v).Count())
        fx.Click(app.ButtonItemAdvanceLayout)
        Assert.True(Snapshot().Values.All(Function(v) v))
        Restore(before)
    End Sub

    ' The dock layout is written to layout.xml and read back from it; an unreadable file is
    ' reported and leaves the layout as it is.
    <Fact>
    Public Sub DockLayoutIsSavedAndLoaded()
        Dim before = Snapshot()
        fx.Ui(Sub() app.ToggleBar(app.UserControlVar, True))
        Method("SaveDockLayout")
        Assert.True(File.Exists(app._designdata))
        fx.Ui(Sub() app.ToggleBar(app.UserControlVar, False))
        fx.Ui(Sub() app.LoadDockLayout(app._designdata))
        Assert.True(fx.Ui(Function() Shown(app.UserControlVar)))
        Assert.True(GlobalVars.layoutloaded)

        File.WriteAllText(app._designdata, "not a layout")
        Dim captions As New List(Of String)
        fx.Ui(Sub()
                  Dim t As New Timer With {.Interval = 50}
                  AddHandler t.Tick, Sub()
                                         For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                             captions.Add(f.Text)
                                             f.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
                  t.Start()
                  app.LoadDockLayout(app._designdata)
                  t.Dispose()
              End Sub)
        Assert.Single(captions)
        Assert.False(GlobalVars.layoutloaded)
        Assert.True(fx.Ui(Function() Shown(app.UserControlVar)))
        Method("DeleteDockLayout")
        Assert.False(File.Exists(app._designdata))
        Restore(before)
    End Sub

    ' A theme chosen from the Style menu, and a custom tint, are applied and stored where the
    ' next start reads them.
    <Fact>
    Public Sub ThemeAndTintAreAppliedAndStored()
        fx.Click(app.ButtonStyleOffice2010Blue)
        Assert.Equal(eStyle.Office2010Blue, StyleManager.Style)
        ' The colour dialog of Custom Color opens on the colour picked last; OK takes it.
        fx.Ui(Sub() app.buttonStyleCustom.SelectedColor = Drawing.Color.FromArgb(255, 200, 30, 40))
        fx.Ui(Function() RemoteTests.Answer(Sub() fx.Click(app.buttonStyleCustom), Sub(f) f.DialogResult = DialogResult.OK))
        Assert.Equal(Drawing.Color.FromArgb(255, 200, 30, 40).ToArgb(), StyleManager.ColorTint.ToArgb())
        Method("SaveUserSettings", "default")
        Dim style As Integer = -1
        fx.Ui(Sub() UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.UIStyle, style, 0, 7))
        Assert.Equal(CInt(eStyle.Office2010Blue), style)
        ' The start (PSPlusApp_Load) reads the tint from UIColorA/R/G/B.
        Assert.Equal({255, 200, 30, 40}, {Setting(UserSettingValues.settingprops.UIColorA), Setting(UserSettingValues.settingprops.UIColorR),
                                          Setting(UserSettingValues.settingprops.UIColorG), Setting(UserSettingValues.settingprops.UIColorB)})
        fx.Ui(Sub() app.AppCommandTheme.Execute(app.buttonStyleOffice2007Blue))
        fx.Ui(Sub() StyleManager.ColorTint = Drawing.Color.Empty)
        Method("SaveUserSettings", "default")
    End Sub

    ' Mini mode hides the ribbon, the tabs and the tool windows, shows the tray icon and uses the
    ' mini mode opacity; leaving it brings the full window and its dock layout back.
    <Fact>
    Public Sub MiniModeShowsOnlyTheConsoleAndComesBack()
        fx.Click(app.ButtonItemShowConsole)
        Dim before = Snapshot()
        fx.Ui(Sub() UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.MiniModeOpacity, 88))
        fx.Click(app.ButtonItemMinimode)
        Dim tray = CType(GetType(PSPlusApp).GetField("_ni", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), NotifyIcon)
        Assert.False(fx.Ui(Function() app.ControlBox OrElse app.RibbonControlPSP.Visible OrElse app.BarMainApp.Visible OrElse app.ShowInTaskbar))
        Assert.True(fx.Ui(Function() tray.Visible))
        Assert.True(fx.Ui(Function() app.Visible))
        Assert.Same(app, fx.Ui(Function() app.ct.Parent))
        Assert.Equal(0.88, fx.Ui(Function() app.Opacity), 2)
        Dim mini = Snapshot()
        Assert.False(mini(app.QuickClickLibrary) OrElse mini(app.SystemExplorer) OrElse mini(app.UserControlVar) OrElse mini(app.UserControlFindResults1))

        fx.Click(app.ButtonItemMinimode)
        Assert.True(fx.Ui(Function() app.ControlBox AndAlso app.RibbonControlPSP.Visible AndAlso app.BarMainApp.Visible AndAlso app.ShowInTaskbar AndAlso app.Visible))
        Assert.False(fx.Ui(Function() tray.Visible))
        Assert.Equal(1.0, fx.Ui(Function() app.Opacity), 2)
        Assert.Equal(88, Setting(UserSettingValues.settingprops.MiniModeOpacity))
        Assert.Equal(before, Snapshot())
        Assert.Same(app.PanelDockContainerConsole, fx.Ui(Function() app.ct.Parent))
        ' Mono prints the X errors of windows remade in a bad order into the console.
        Assert.DoesNotContain("X11 Error", fx.ConsoleText)
    End Sub

    ' The opacity slider and the console's right-click menu (Opacity, Always on Top) set opacity
    ' and always-on-top.
    <Fact>
    Public Sub OpacityAndAlwaysOnTop()
        fx.Ui(Sub() app.SliderItemOpacity.Value = 85)
        Assert.Equal(0.85, fx.Ui(Function() app.Opacity), 2)
        Assert.Equal(85, Setting(UserSettingValues.settingprops.MiniModeOpacity))

        ' The console makes its menu anew each time it opens, asking the window for the states.
        Dim menu = CType(GetType(ConsoleControl).GetProperty("_menu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app.ct), ContextMenuStrip)
        Dim entry = Function(text As String) fx.Ui(Function()
                                                       menu.Show(app.ct, New Drawing.Point(10, 10))
                                                       Return menu.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = text)
                                                   End Function)
        fx.Ui(Sub() entry("Opacity").DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "70%").PerformClick())
        Assert.Equal(0.7, fx.Ui(Function() app.Opacity), 2)
        fx.Ui(Sub() entry("Always on Top").PerformClick())
        Assert.True(fx.Ui(Function() app.TopMost))
        Assert.True(fx.Ui(Function() entry("Always on Top").Checked))
        fx.Ui(Sub() entry("Always on Top").PerformClick())
        Assert.False(fx.Ui(Function() app.TopMost OrElse entry("Always on Top").Checked))
        fx.Ui(Sub() menu.Close())

        Dim value As Double = -1
        fx.Ui(Sub() app.MyOpacity(value))
        Assert.Equal(0.7, value, 2)
        fx.Ui(Sub() app.SliderItemOpacity.Value = 100)
        Assert.Equal(1.0, fx.Ui(Function() app.Opacity), 2)
    End Sub

    ' At the window's normal size every group of the Home tab is reachable: the groups that do
    ' not fit collapse to a button that drops them down, and New GUID opens its dialog from the
    ' dropped-down Utilities group.
    <Fact>
    Public Sub EveryRibbonGroupIsReachableAtTheNormalSize()
        fx.Ui(Sub() Tool(app.RibbonTabItemHome).PerformClick())
        Assert.Empty(Outside(app.RibbonPanel1))
        Dim guid = Tool(app.ButtonItemNewGUID)
        fx.Ui(Sub()
                  If Not guid.Owner.Visible Then app.RibbonBarUtilities.Controls.OfType(Of Button)().Single().PerformClick()
              End Sub)
        Assert.True(fx.Ui(Function() guid.Owner.Visible AndAlso guid.Visible))
        ' The drop-down closes as the item is clicked; the item opens its dialog.
        fx.Ui(Sub() CType(guid.Owner.TopLevelControl, ToolStripDropDown).Close())
        Assert.Equal({"Create GUID"}, fx.Ui(Function() RemoteTests.Answer(Sub() guid.PerformClick())).ToArray())
    End Sub

    ' An image-only item whose image is a blank placeholder shows its tooltip, or its text: the
    ' Find Results toolbar and the Learning Center button of the ribbon.
    <Fact>
    Public Sub ItemsWithABlankImageShowTheirTooltipOrText()
        Dim shown = fx.Ui(Function() {Tool(app.UserControlFindResults1.ButtonItemLeft), Tool(app.ButtonItemStartHelp)}.Select(Function(t) If(t.DisplayStyle = ToolStripItemDisplayStyle.Image, "", t.Text)).ToArray())
        Assert.Equal({"Go to previous line", "Learning Center"}, shown)
    End Sub

    ' The PowerShell editor's ribbon tab fits the window: its Run group shows the items' labels
    ' where a click lands on them, and its Debug button switches debug mode off and on again.
    <Fact>
    Public Sub EditorRibbonShowsItsItemsWhereTheyAreClicked()
        fx.Click(app.ButtonItemNewPSMain)
        Dim ed = fx.Ui(Function() CType(app._ActiveEditor, PSEditorControl))
        Try
            fx.Ui(Sub() Tool(ed.Execution.RibbonTabItem).PerformClick())
            Assert.Empty(Outside(ed.Execution))
            Dim run As BaseItem() = {ed.ButtonItemContinue, ed.ButtonItemStep, ed.ButtonItem12, ed.ButtonItem21, ed.ButtonItem25, ed.ButtonItem6}
            Assert.Equal({"Continue", "Step", "Step Out", "Step Over", "Run to Cursor", "Stop"}, fx.Ui(Function() run.Select(Function(i) Tool(i).Text).ToArray()))
            For Each i In run
                Assert.True(fx.Ui(Function()
                                      Dim t = Tool(i)
                                      Dim middle As New Drawing.Point(t.Bounds.X + t.Bounds.Width \ 2, t.Bounds.Y + t.Bounds.Height \ 2)
                                      Return t.Bounds.Height > 0 AndAlso t.Owner.ClientRectangle.Contains(t.Bounds) AndAlso t.Owner.GetItemAt(middle) Is t
                                  End Function), i.Name)
            Next
            Dim debug = Tool(ed.ButtonItemDebug)
            Assert.True(fx.Ui(Function() debug.Owner.Visible AndAlso debug.Visible AndAlso ed.ButtonItemDebug.Checked))
            fx.Ui(Sub() debug.PerformClick())
            Assert.False(fx.Ui(Function() ed.ButtonItemDebug.Checked OrElse ed.ButtonItemNewBreakpoints.Enabled))
            fx.Ui(Sub() debug.PerformClick())
            Assert.True(fx.Ui(Function() ed.ButtonItemDebug.Checked AndAlso ed.ButtonItemNewBreakpoints.Enabled))
        Finally
            fx.Click(app.ButtonItemTabClose)
        End Try
    End Sub

    ' With many documents open the document tabs scroll: a new tab, and a tab selected again, is
    ' brought into view.
    <Fact>
    Public Sub DocumentTabsBringTheSelectedTabIntoView()
        Dim strip = fx.Ui(Function() app.BarMainApp.Controls.OfType(Of TabStrip)().Single())
        Dim inView = Function() fx.Ui(Function()
                                          strip.Refresh()
                                          Return Enumerable.Range(0, strip.Width).Any(Function(x) strip.HitTest(x, strip.Height \ 2) Is strip.SelectedTab)
                                      End Function)
        Dim before = fx.Ui(Function() app.BarMainApp.Items.Cast(Of BaseItem)().ToList())
        Try
            For i = 1 To 10
                fx.Click(app.ButtonItemNewPSMain)
                Assert.True(inView(), "new document " & i)
            Next
            fx.Click(app.ButtonItemShowConsole)
            Assert.Same(app.DockContainerItemConsole, fx.Ui(Function() app.BarMainApp.SelectedDockContainerItem))
            Assert.True(inView(), "the console")
        Finally
            fx.Ui(Sub()
                      For Each d In app.BarMainApp.Items.OfType(Of DockContainerItem)().Where(Function(x) Not before.Contains(x)).ToList()
                          app.BarMainApp.CloseDockTab(d)
                      Next
                  End Sub)
        End Try
    End Sub

    ' A news feed added on the start page opens in a tab of its own when its entry is clicked,
    ' and the tab shows the feed's panel (here the note that the feed could not be read).
    <Fact>
    Public Sub NewsFeedOpensInATabOfTheStartPage()
        Dim page = app.UserControlStartPage1
        Dim url As String = "http://127.0.0.1:" & SharingTests.FreePort() & "/rss"
        Dim seen = fx.Ui(Function() RemoteTests.Answer(Sub() fx.Click(page.ButtonItemAdd),
                                                       Sub(f)
                                                           Dim news = CType(f, FormNews)
                                                           news.TextBoxTitle.Text = "Test feed"
                                                           news.TextBoxLinks.Text = url
                                                           news.OK_Button.PerformClick()
                                                       End Sub))
        Assert.Equal({"Add News Feed"}, seen.ToArray())
        Dim item = fx.Ui(Function() page.ItemPanelNews.Items.OfType(Of CheckBoxItem)().Single(Function(i) i.Text = "Test feed"))
        Dim feedTab As TabItem = Nothing
        Try
            fx.Ui(Sub() item.Checked = True)
            fx.Click(item)
            feedTab = fx.Ui(Function() page.TabControlStart.SelectedTab)
            Assert.Equal(url, CStr(feedTab.Tag))
            Assert.Same(page.TabControlStart, fx.Ui(Function() feedTab.AttachedControl.Parent))
            Assert.True(fx.Ui(Function() feedTab.AttachedControl.Controls(0).Height > 0))
        Finally
            fx.Ui(Sub()
                      If feedTab IsNot Nothing Then
                          page.TabControlStart.Tabs.Remove(feedTab)
                          page.TabControlStart.Controls.Remove(feedTab.AttachedControl)
                      End If
                      page.ItemPanelNews.Items.Remove(item)
                  End Sub)
        End Try
    End Sub

End Class
