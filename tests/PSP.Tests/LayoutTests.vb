Imports System.Reflection
Imports DevComponents.DotNetBar
Imports PSP.ST.Components

' Layout and appearance of the main window: tool windows, layouts, dock layout file, theme and
' tint, mini mode, opacity and always-on-top. Each test puts back what it changed.
<Collection("App")>
Public Class LayoutTests
    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
    End Sub

    ' Runs a handler of the window (most are Private) on the UI thread, as its button does.
    Private Sub Handler(ByVal name As String)
        Method(name, Nothing, EventArgs.Empty)
    End Sub

    Private Sub Method(ByVal name As String, ParamArray args As Object())
        fx.Ui(Sub() GetType(PSPlusApp).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(app, args))
    End Sub

    ' The tool windows with their View buttons and the handlers of those buttons.
    Private Function Views() As List(Of Tuple(Of String, Control, ButtonItem))
        Return New List(Of Tuple(Of String, Control, ButtonItem)) From {
            Tuple.Create("ButtonItemLibraryView_Click", CType(app.QuickClickLibrary, Control), app.ButtonItemLibraryView),
            Tuple.Create("ButtonItemSnippetsView_Click", CType(app.UserControlSnippets, Control), app.ButtonItemSnippetsView),
            Tuple.Create("ButtonItemSourceControlView_Click", CType(app.UserControlFileSCC1, Control), app.ButtonItemSourceControlView),
            Tuple.Create("ButtonItemRemotingView_Click", CType(app.UserControlRemote, Control), app.ButtonItemRemotingView),
            Tuple.Create("ButtonItemFindResultsView_Click", CType(app.UserControlFindResults1, Control), app.ButtonItemFindResultsView),
            Tuple.Create("ButtonItemHistoryView_Click", CType(app.UserControlCommandHistory, Control), app.ButtonItemHistoryView),
            Tuple.Create("ButtonItemVariablesView_Click", CType(app.UserControlVar, Control), app.ButtonItemVariablesView),
            Tuple.Create("ButtonItemSystemExplorerView_Click", CType(app.SystemExplorer, Control), app.ButtonItemSystemExplorerView),
            Tuple.Create("ButtonItemCallStackView_Click", CType(app.UserControlCallStack1, Control), app.ButtonItemCallStackView),
            Tuple.Create("ButtonItemBreakpointsView_Click", CType(app.UserControlBreakpoint1, Control), app.ButtonItemBreakpointsView),
            Tuple.Create("ButtonItemBookmarksView_Click", CType(app.UserControlBookmark1, Control), app.ButtonItemBookmarksView)}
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

    ' Each View button shows or hides its tool window, following its check mark; the console
    ' button also keeps its state for the next start. The buttons follow the windows again when
    ' the console is resized.
    <Fact>
    Public Sub ViewButtonsShowAndHideTheirToolWindows()
        Dim before = Snapshot()
        For Each v In Views()
            fx.Ui(Sub() v.Item3.Checked = False)
            Handler(v.Item1)
            Assert.False(fx.Ui(Function() CType(v.Item2.Parent, PanelDockContainer).DockContainerItem.Visible), v.Item1)
            fx.Ui(Sub() v.Item3.Checked = True)
            Handler(v.Item1)
            Assert.True(fx.Ui(Function() Shown(v.Item2)), v.Item1)
        Next
        Dim consoleButton = CType(GetType(PSPlusApp).GetProperty("ButtonItemConsole", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), CheckBoxItem)
        Dim consoleWas As Boolean = fx.Ui(Function() consoleButton.Checked)
        fx.Ui(Sub() consoleButton.Checked = False)
        Handler("ButtonItemConsole_Click")
        Assert.False(fx.Ui(Function() CType(app.PanelConsoleM.Parent, PanelDockContainer).DockContainerItem.Visible))
        Assert.False(fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState)))
        fx.Ui(Sub() consoleButton.Checked = True)
        Handler("ButtonItemConsole_Click")
        Assert.True(fx.Ui(Function() Shown(app.PanelConsoleM)))
        Assert.True(fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState)))

        fx.Ui(Sub() app.ToggleBar(app.UserControlVar, False))
        Handler("consolesizeTimer_Tick")
        Assert.False(fx.Ui(Function() app.ButtonItemVariablesView.Checked))
        Assert.True(fx.Ui(Function() app.ButtonItemLibraryView.Checked))
        Restore(before)
        fx.Ui(Sub() consoleButton.Checked = consoleWas)
        Handler("ButtonItemConsole_Click")
    End Sub

    ' The start page button shows or hides the Getting Started tab and remembers that choice.
    <Fact>
    Public Sub StartPageButtonShowsOrHidesGettingStarted()
        Dim was As Boolean = fx.Ui(Function() app.DockContainerItemGettingStarted.Visible)
        For Each expected In {Not was, was}
            Handler("ButtonItemStartPage_Click")
            Assert.Equal(expected, fx.Ui(Function() app.DockContainerItemGettingStarted.Visible))
            Assert.Equal(expected, fx.Ui(Function() app.ButtonItemStartPage.Checked))
            Assert.Equal(expected, fx.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.OpenHelpAutomatically)))
            If expected Then Assert.Same(app.DockContainerItemGettingStarted, fx.Ui(Function() app.BarMainApp.SelectedDockContainerItem))
        Next
        Handler("ButtonItemShowConsole_Click")
    End Sub

    ' Basic layout keeps only the library and System Explorer; advanced shows every tool window.
    <Fact>
    Public Sub BasicAndAdvancedLayouts()
        Dim before = Snapshot()
        Handler("ButtonItemBasicLayout_Click")
        Dim basic = Snapshot()
        Assert.True(basic(app.QuickClickLibrary) AndAlso basic(app.SystemExplorer))
        Assert.Equal(2, basic.Values.Where(Function(v) v).Count())
        Handler("ButtonItemAdvanceLayout_Click")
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
        fx.Ui(Sub() app.AppCommandTheme.Execute(app.ButtonStyleOffice2010Blue))
        Assert.Equal(eStyle.Office2010Blue, StyleManager.Style)
        fx.Ui(Sub()
                  app.buttonStyleCustom.SelectedColor = Drawing.Color.FromArgb(255, 200, 30, 40)
                  app.AppCommandTheme.Execute(app.buttonStyleCustom)
              End Sub)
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
        Handler("ButtonItemShowConsole_Click")
        Dim before = Snapshot()
        fx.Ui(Sub() UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.MiniModeOpacity, 88))
        Handler("ButtonItemMinimode_Click")
        Dim tray = CType(GetType(PSPlusApp).GetField("_ni", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), NotifyIcon)
        Assert.False(fx.Ui(Function() app.ControlBox OrElse app.RibbonControlPSP.Visible OrElse app.BarMainApp.Visible OrElse app.ShowInTaskbar))
        Assert.True(fx.Ui(Function() tray.Visible))
        Assert.True(fx.Ui(Function() app.Visible))
        Assert.Same(app, fx.Ui(Function() app.ct.Parent))
        Assert.Equal(0.88, fx.Ui(Function() app.Opacity), 2)
        Dim mini = Snapshot()
        Assert.False(mini(app.QuickClickLibrary) OrElse mini(app.SystemExplorer) OrElse mini(app.UserControlVar) OrElse mini(app.UserControlFindResults1))

        Handler("ButtonItemMinimode_Click")
        Assert.True(fx.Ui(Function() app.ControlBox AndAlso app.RibbonControlPSP.Visible AndAlso app.BarMainApp.Visible AndAlso app.ShowInTaskbar AndAlso app.Visible))
        Assert.False(fx.Ui(Function() tray.Visible))
        Assert.Equal(1.0, fx.Ui(Function() app.Opacity), 2)
        Assert.Equal(88, Setting(UserSettingValues.settingprops.MiniModeOpacity))
        Assert.Equal(before, Snapshot())
        Assert.Same(app.PanelDockContainerConsole, fx.Ui(Function() app.ct.Parent))
    End Sub

    ' The opacity slider and the console's system menu set opacity and always-on-top.
    <Fact>
    Public Sub OpacityAndAlwaysOnTop()
        fx.Ui(Sub() app.SliderItemOpacity.Value = 85)
        Assert.Equal(0.85, fx.Ui(Function() app.Opacity), 2)
        Assert.Equal(85, Setting(UserSettingValues.settingprops.MiniModeOpacity))

        Dim menu = Function(request As ConsoleControl.Request, data As Integer) As Integer
                       Dim args As Object() = {request, data}
                       fx.Ui(Sub() GetType(PSPlusApp).GetMethod("ConsoleControl1_onMenuRequest", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, args))
                       Return CInt(args(1))
                   End Function
        menu(ConsoleControl.Request.SetOpacity, 70)
        Assert.Equal(70, menu(ConsoleControl.Request.GetOpacity, 0))
        menu(ConsoleControl.Request.SetAlywaysOnTop, 1)
        Assert.True(fx.Ui(Function() app.TopMost))
        Assert.Equal(1, menu(ConsoleControl.Request.GetAlwaysOnTop, 0))
        menu(ConsoleControl.Request.SetAlywaysOnTop, 0)
        Assert.Equal(0, menu(ConsoleControl.Request.GetAlwaysOnTop, 1))

        Dim value As Double = -1
        fx.Ui(Sub() app.MyOpacity(value))
        Assert.Equal(0.7, value, 2)
        fx.Ui(Sub() app.SliderItemOpacity.Value = 100)
        Assert.Equal(1.0, fx.Ui(Function() app.Opacity), 2)
    End Sub

End Class
