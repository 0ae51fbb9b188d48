' Keeps the main form's settings and the hosted console in step. Command keywords load from two
' files into _authorizedexec with a True or False flag and are saved back into the same two files.
' User settings are written from the form's state on save and applied back to the console control
' ct, PlusHost1, the open editors, the debug flags and the source-control plugin. The rest manages
' profile files and wraps console font, size, clipboard, opacity and intellisense-mode operations.
' Most Friend and Public entry points re-invoke themselves on the UI thread before they touch
' controls.
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text.Tagging.Implementation
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports PSP.NativeAPI
Imports ActiproSoftware.Text
Imports System.IO
Imports PSP.ST.Components
Imports System.Drawing
Imports System.Drawing.Text
Imports PSP.FileHelper
Imports System.Windows.Forms
Imports System.Management
Imports PSP.CollectionsHelper
Imports PSP.Utils.JSON

Partial Friend Class PSPlusApp
  Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Functions"

#Region "files"
  ''' <summary>
  ''' Builds _authorizedexec from two keyword files. Each line is trimmed and lowercased, and blank
  ''' lines are skipped. The first occurrence of a keyword wins, so duplicates are ignored. Any
  ''' exception is logged and whatever was loaded so far is kept.
  ''' </summary>
  Private Sub LoadAuthorizedKeywords()
    Try
      Dim rd As StreamReader
      ' keyfilename2 is read first, and its keywords are stored False. A keyword listed in both
      ' files therefore stays False, because the later Add from keyfilename1 is skipped by
      ' ContainsKey.
      If File.Exists(keyfilename2) Then
        rd = File.OpenText(keyfilename2)
        Do Until rd.EndOfStream
          Dim s = rd.ReadLine.Trim.ToLower
          If s <> String.Empty Then
            If Not _authorizedexec.ContainsKey(s) Then
              _authorizedexec.Add(s, False)
            End If
          End If
        Loop
        rd.Close()
      End If
      If File.Exists(keyfilename1) Then
        rd = File.OpenText(keyfilename1)
        Do Until rd.EndOfStream
          Dim s = rd.ReadLine.Trim.ToLower
          If s <> String.Empty Then
            If Not _authorizedexec.ContainsKey(s) Then
              _authorizedexec.Add(s, True)
            End If
          End If
        Loop
        rd.Close()
      End If
      ' The built-in list is used only when neither file gave any keyword, for example when both
      ' files are missing or hold only blank lines. Every default entry is stored True.
      If _authorizedexec.Count = 0 Then
        'default list
        Dim defaultlist = "get-childitem;dir;ls;foreach-object;?;%;get-acl;get-alias;get-authenticodesignature;" & _
        "get-clipboard;get-command;get-content;get-culture;get-date;get-executionpolicy;get-help;get-history;" & _
        "get-host;get-item;get-itemproperty;get-location;get-member;get-process;get-psdrive;get-psprovider;" & _
        "get-pssnapin;get-service;get-uiculture;get-wmiobject;join-path"
        ' The default entries are already lowercase, so they match keys that were loaded from the
        ' files.
        For Each x In defaultlist.Split(";"c)
          If Not _authorizedexec.ContainsKey(x) Then
            _authorizedexec.Add(x, True)
          End If
        Next
      End If
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub
  ''' <summary>
  ''' Writes True keywords to keyfilename1 and False ones to keyfilename2, the same mapping
  ''' LoadAuthorizedKeywords reads back, so each flag survives a save and reload. File.CreateText
  ''' truncates both files on every save.
  ''' </summary>
  Private Sub SaveAuthorizedKeywords()
    Try
      'save authorized commands to file
      Using wr1 As StreamWriter = File.CreateText(keyfilename1), wr2 As StreamWriter = File.CreateText(keyfilename2)
      For Each key In _authorizedexec.Keys
        If _authorizedexec.Item(key) Then
          wr1.WriteLine(key)
        Else
          wr2.WriteLine(key)
        End If
      Next
      wr1.Close()
      wr2.Close()
      End Using
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub
#End Region

#Region "General"
  ''' <summary>
  ''' Save current app settings
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SaveUserSettings(ByVal name As String)
    Try
      'save folder/files settings
      UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.RibbonControlPSPExpanded, RibbonControlPSP.Expanded)
      ' The style tint is stored as four separate numeric settings (A, R, G, B) instead of one
      ' color value.
      UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.UIStyle, Me.StyleManager1.ManagerStyle)
      UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.UIColorA, Me.StyleManager1.ManagerColorTint.A)
      UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.UIColorR, Me.StyleManager1.ManagerColorTint.R)
      UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.UIColorG, Me.StyleManager1.ManagerColorTint.G)
      UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.UIColorB, Me.StyleManager1.ManagerColorTint.B)
      'save form size and location
      If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveWindowPosition) Then
        ' A normal window saves its current bounds. A maximized or minimized window saves
        ' RestoreBounds instead, so the stored size is the normal-state geometry. The Maximized
        ' flag below records the state separately.
        If Me.WindowState = FormWindowState.Normal Then
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormHeight, Me.Height)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormWidth, Me.Width)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormTop, Me.Top)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormLeft, Me.Left)
        Else
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormHeight, Me.RestoreBounds.Height)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormWidth, Me.RestoreBounds.Width)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormTop, Me.RestoreBounds.Top)
          UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.FormLeft, Me.RestoreBounds.Left)
        End If
        If Me.WindowState = FormWindowState.Maximized Then
          UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.Maximized, True)
        Else
          UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.Maximized, False)
        End If
      End If
      ' The values above are only set in memory. They reach the "Default" settings store only when
      ' SaveSettings is on.
      If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveSettings) Then
        UserSettingValues._SaveUserSettings("Default")
      End If
      'save history settings
      If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory) Then
        UserControlCommandHistory.SaveHistory(GlobalVars.historyfile)
      End If
      'save alias settings
      hider.Clear()
      If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveAlias) Then
        ' The alias file path is wrapped in double quotes so the export-alias command still parses
        ' when the path contains spaces.
        ExecuteSilent("export-alias """ & aliasfile & """")
      End If
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub
  ''' <summary>
  ''' Apply app settings
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub ApplySettings()
    Try
      ' When called from another thread, it runs itself synchronously on the UI thread and
      ' returns, so every control below is touched from one thread.
      If InvokeRequired Then
        Me.Invoke(New _ApplySettings(AddressOf ApplySettings))
        Exit Sub
      End If
      'apply settings
      PlusHost1.UseIntellisense = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense)

      ct.canAutoAdjust = True

      If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EnableFormMove) Then
        ct.EnableFormMove(Me.Handle)
      Else
        ct.DisableFormMove()
      End If


      ' CMD_QuickEdit also writes QuickEditEnabled back to the settings, so the value read here is
      ' re-persisted unchanged.
      CMD_QuickEdit(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled))
      CMD_AutoBuffer(True)
      Dim mymode As Integer = -1
      ' The intellisense mode is applied only when GetUserSettingNumeric returns True for the
      ' range 0 to 2. Each UseMenu call then overrides the UseIntellisense value set above: mode 0
      ' turns it off, while modes 1 and 2 turn it on with or without the menu.
      If UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, mymode, 0, 2) Then
        Select Case mymode
          Case 0
            UseMenu1()
          Case 1
            UseMenu2()
          Case 2
            UseMenu3()
          Case Else
        End Select
      End If

      ct.ListenTrigger = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense)

      ' For each dock container whose hosted control has an editor as its first child, the editor
      ' re-reads its syntax settings and then applies them.
      For Each b As DevComponents.DotNetBar.BaseItem In BarMainApp.Items
        If TryCast(b, DevComponents.DotNetBar.DockContainerItem).Control.Controls.Count > 0 Then
          If TypeOf TryCast(b, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0) Is UserControlEditorBase Then
            CType(TryCast(b, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).SyntaxEditorSettingInit()
            CType(TryCast(b, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).SyntaxEditorSettingApply()
          End If
        End If
      Next
      PSP.Components.PlusHost.main._writeDebug = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.WriteDebug)
      ' The mode is read straight into _writeDebugMode through the ByRef argument, limited to the
      ' range 0 to 1.
      UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.WriteDebugMode, PSP.Components.PlusHost.main._writeDebugMode, 0, 1)

      PSP.Components.PlusHost.main.ErrorListAutohide = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ErrorListAutoHide)
      ' Plugin errors are caught here so that a failing source-control provider is logged without
      ' undoing the settings already applied above.
      Try
        Dim newscc = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.SCCPlugin)
        ' "None" or an empty name turns source control off and empties the file tree. No plugin is
        ' loaded in that case.
        If newscc = "None" Or newscc = "" Then
          Me.UserControlFileSCC1.msscci.MSSCCIName = newscc
          Me.UserControlFileSCC1.enableSCC(False)
          Me.UserControlFileSCC1.treeViewDirFile.Nodes.Clear()
          Exit Try
        End If
        ' When the configured plugin is already the active one, nothing is torn down or reloaded.
        If newscc = Me.UserControlFileSCC1.msscci.MSSCCIName Then Exit Try
        ' The current plugin is torn down in reverse order of setup (close project, uninitialize,
        ' free library), each step only if it had succeeded.
        If UserControlFileSCC1.msscci.openpass Then UserControlFileSCC1.msscci.CloseProject()
        If UserControlFileSCC1.msscci.initpass Then UserControlFileSCC1.msscci.Uninitialize()
        If UserControlFileSCC1.msscci.loadpass Then UserControlFileSCC1.msscci.FreeLibrary()
        ' With an empty _sccDict nothing is reloaded after the teardown, so source control stays
        ' unloaded.
        If _sccDict.Count > 0 Then
          If Not _sccDict.ContainsKey(newscc) Then
            MsgBox(String.Format("Previously configured plugin '{0}' not found.", newscc), MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, "Plugin not found")
            Exit Try
          End If
          Dim sccprovider = _sccDict(newscc)
          ' _sccDict maps the plugin name to a subkey under HKEY_LOCAL_MACHINE, whose
          ' SCCServerPath value is the library path passed to LoadLibrary.
          Dim mykey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sccprovider)
          Dim mysccprovider As String = mykey.GetValue("SCCServerPath").ToString
          UserControlFileSCC1.msscci.MSSCCIName = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.SCCPlugin)
          UserControlFileSCC1.msscci.LoadLibrary(mysccprovider)
          ' The source-control UI is enabled only if Initialize succeeds.
          If UserControlFileSCC1.msscci.Initialize("PSPSCC", Me.Handle) Then
            UserControlFileSCC1.enableSCC(True)
          Else
            UserControlFileSCC1.enableSCC(False)
          End If
        End If
      Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
      End Try
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub
  ''' <summary>
  ''' Create the specified profile
  ''' </summary>
  ''' <param name="path"></param>
  ''' <remarks></remarks>
  Friend Sub CMD_CreateProfile(path As String)
    ' Creates the parent folder if it is missing. FileMode.Create then makes an empty file, and an
    ' existing file at the path is truncated to zero length. On failure the user is told and the
    ' method returns without opening anything.
    Try
      Dim folder = IO.Path.GetDirectoryName(path)
      If Not IO.Directory.Exists(folder) Then
        IO.Directory.CreateDirectory(folder)
      End If
      Dim profile As IO.FileStream = New IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write)
      profile.Close()
    Catch ex As Exception
      meMessageBox(My.Resources.Messages.TxtUnableDeleteProfile2 & ex.Message, "Create Profile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, False)
      Exit Sub
    End Try
    CMD_OpenProfile(path)
  End Sub
  ''' <summary>
  ''' Open the specified file in the editor
  ''' </summary>
  ''' <param name="path"></param>
  ''' <remarks></remarks>
  Friend Sub CMD_OpenProfile(path As String)
    ' Marshals to the UI thread before opening the file in the editor.
    If InvokeRequired Then
      Me.Invoke(New _cmd_openprofile(AddressOf CMD_OpenProfile), path)
    Else
      OpenFile(path)
    End If
  End Sub
  ''' <summary>
  ''' Delete the specified profile
  ''' </summary>
  ''' <param name="path"></param>
  ''' <remarks></remarks>
  Private Sub CMD_DeleteProfile(path As String)
    Dim ans As MsgBoxResult = DevComponents.DotNetBar.MessageBoxEx.Show(My.Resources.Messages.TxtConfirmDeleteProfile, "Delete Profile", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
    ' Only an explicit Yes deletes; No and Cancel both leave the file in place.
    If ans <> MsgBoxResult.Yes Then Exit Sub
    Try
      If File.Exists(path) Then
        File.Delete(path)
      End If
    Catch ex As Exception
      meMessageBox(My.Resources.Messages.TxtUnableDeleteProfile2 & ex.Message, "Delete Profile", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, False)
    End Try
  End Sub
  ''' <summary>
  ''' Delete a profile if it's empty
  ''' </summary>
  ''' <param name="path"></param>
  ''' <remarks></remarks>
  Private Sub CleanProfile(path As String)
    ' Removes a profile only when it has zero length, such as one made by CMD_CreateProfile and
    ' never saved with content. Non-empty or missing files are left alone.
    If File.Exists(path) Then
      Dim fi As New FileInfo(path)
      If fi.Length = 0 Then
        Try
          File.Delete(path)
        Catch ex As Exception
          meMessageBox(String.Format(My.Resources.Messages.TxtUnableDeleteProfile, path) & ex.Message, "Clean Profile", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, False)
        End Try
      End If
    End If
  End Sub

  ''' <summary>
  ''' Obtain console background color and set a compatible editor background
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub AdjustColor()
    Try
      ' When isVista() is True the color is read from the console control. Otherwise it is read
      ' from the registry entry for this executable's path, then converted to a .NET Color for the
      ' panel p6.
      If isVista() Then
        ct.p6.BackColor = PSP.Components.ConsoleControl.Helper.NativeColor2Color(ct.GetBackColor)
      Else
        ct.p6.BackColor = PSP.Components.ConsoleControl.Helper.NativeColor2Color(PSP.Components.ConsoleControl.Helper.GetConsoleBackgroundColorFromReg(System.Windows.Forms.Application.ExecutablePath))
      End If
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub
#End Region

#Region "console"
  ''' <summary>
  ''' Copy Console Text line under Cursor to Clipboard
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CopyToClipboard()
    Try
      ' GetCurrentLine returns Nothing when there is no line. Otherwise its first two elements are
      ' joined to form the copied text.
      Dim s() As String = PlusHost1.GetCurrentLine
      If s Is Nothing Then Exit Sub
      Dim cmd = s(0) & s(1)
      ' An empty line clears the clipboard instead, because Clipboard.SetText rejects an empty
      ' string.
      If cmd = "" Then
        Clipboard.Clear()
      Else
        Clipboard.SetText(cmd)
      End If
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub

  ''' <summary>
  ''' Applies the font family, then recomputes the font size between StartDrag and EndDrag, the same
  ''' sequence SetConsoleFont uses for non-Terminal fonts.
  ''' </summary>
  Friend Sub SetFontFace(name As String)
    ct.SetFontFamily(name)
    ct.StartDrag()
    ct.UpdateFontSize(False)
    ct.EndDrag()
    ct.AdjustBlank()
  End Sub

  Private Sub ClearHost()
    ' Sends virtual key 27 (Escape) to the console before running clear-host.
    Native.SendVKCode(27, 1)
    PlusHost1.Execute("clear-host", False)
  End Sub

  ''' <summary>
  ''' The selected combo item's Tag holds the font family name. The cover is shown while the console
  ''' is resized and hidden afterwards.
  ''' </summary>
  Public Sub SetConsoleFont(comboItem As DevComponents.DotNetBar.ComboBoxItem)
    Dim combo As DevComponents.DotNetBar.ComboBoxItem = comboItem.SelectedItem
    ct.CoverShow()
    ct.SetFontFamily(combo.Tag)
    ' The Terminal font takes a plain UpdateSize instead of the font-size recompute used for other
    ' families.
    If combo.Tag.ToString.ToLower <> "terminal" Then
      ct.StartDrag()
      ct.UpdateFontSize(False)
      ct.EndDrag()
    Else
      ct.UpdateSize(False)
    End If
    ct.AdjustBlank()
    Dim _fontfile = ct.GetFontFamily.ToLower

    ct.CoverHide()
  End Sub


  Private Sub Show_AddMoreFonts()
    ' Administrators get the dialog directly, and a Retry result relaunches this executable
    ' elevated with "-font". Everyone else is warned and the elevated relaunch happens at once.
    If GlobalVars.isAdmin Then
      dlgAddFonts.ShowDialog(Me)
      If dlgAddFonts.DialogResult = Windows.Forms.DialogResult.Retry Then
        ' Launch the same process in admin mode and try to perform the operation...
        RunElevated(Application.ExecutablePath, "-font")
      End If
      dlgAddFonts.Close()
      dlgAddFonts = Nothing
    Else
      meMessageBox("This operation requires elevated Administrative rights. Another PowerShell Plus instance will be run to Update the Console Fonts...", "Update Console Fonts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, False)
      ' Launch the same process in admin mode and try to perform the operation...
      RunElevated(Application.ExecutablePath, "-font")
    End If

  End Sub

  ''' <summary>
  ''' Grab all text plus images from Console and copy to clipboard
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub _DoScreenShot()
    ' Puts three formats on the clipboard in one DataObject: an HTML fragment, a bitmap of the
    ' console, and the text variable passed to GetHardcopy as plain text.
    Dim img = ct.CreateHardcopy
    Clipboard.Clear()
    Dim dobj As New DataObject
    Dim text As String = ""
    dobj.SetData(DataFormats.Html, True, helpers.MakeClipboardHtmlFragment(ct.GetHardcopy(text)))
    dobj.SetData(DataFormats.Bitmap, True, img)
    dobj.SetData(DataFormats.Text, True, text)
    Clipboard.SetDataObject(dobj)
  End Sub

  ''' <summary>
  ''' Marshals to the UI thread, then sets the size and resizes the console to match.
  ''' </summary>
  Friend Sub SetFontSize(ByVal size As Integer)
    If InvokeRequired Then
      Me.Invoke(New _SetFontSize(AddressOf SetFontSize), size)
      Exit Sub
    End If
    ct.SetFontSize(size)
    ct.UpdateSize(False)
    ct.AdjustBlank()
  End Sub

  ''' <summary>
  ''' Show the properties for the console
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub ShowConsoleProperties()
    Try
      If InvokeRequired Then
        Me.Invoke(New _ShowConsoleProperties(AddressOf ShowConsoleProperties))
        Exit Sub
      End If
      ct.ShowProperties()
      CLog.WriteLog("ShowProperties()")
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub

  Public Sub HandleEditor()
    If InvokeRequired Then
      Me.Invoke(New _HandleEditor(AddressOf HandleEditor))
      Exit Sub
    End If
    ' Opens a file only when the application was started as an editor with a file to open.
    If _isEditorlaunch Then
      OpenFile(_editorLaunchFile)
    End If
  End Sub

#End Region

#Region "MAIN APPLICATION"

  ''' <summary>
  ''' The value is ByRef in both directions. A negative input changes nothing and only returns the
  ''' current opacity, so MyOpacity(-1) on a form at 0.85 leaves value at 0.85. Off the UI thread,
  ''' the args array carries the updated value back from Invoke.
  ''' </summary>
  Friend Sub MyOpacity(ByRef value As Double)
    If InvokeRequired Then
      Dim args() As Object = {value}
      Me.Invoke(New _MyOpacity(AddressOf MyOpacity), args)
      value = CDbl(args(0))
    Else
      If value >= 0 Then
        Try
          Me.Opacity = value
        Catch ex As Exception
          CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
      End If
      value = Me.Opacity
    End If
  End Sub

  Friend Sub _SetConsoleTitle(ByVal text As String)
    Try
      If Not Me.Visible Then Exit Sub
      ' The title is rebuilt only when the form is visible and has a control box. The text is
      ' wrapped in brackets, so "PS" becomes "[PS]" at the {0} slot of _titleTemplate.
      If Me.ControlBox Then Me.Text = String.Format(_titleTemplate, "[" & text & "]")
    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
    End Try
  End Sub

  Private Function UpdateSize() As Size
    If InvokeRequired Then
      ' BeginInvoke only queues the work, so an off-thread caller gets an empty Size back at once
      ' instead of the new size.
      Me.BeginInvoke(New _UpdateSize(AddressOf UpdateSize))
    Else
      UpdateSize = ct.UpdateSize(False)
      ct.AdjustBlank()
    End If
  End Function

  Private Function UpdateSizeFixed() As Size
    If InvokeRequired Then
      Me.BeginInvoke(New _UpdateSizeFixed(AddressOf UpdateSizeFixed))
    Else
      ' Fixes the console size before measuring. The off-thread path returns an empty Size, as in
      ' UpdateSize.
      ct.SetFixedSize()
      UpdateSizeFixed = ct.UpdateSize(False)
      ct.AdjustBlank()
    End If
  End Function

  Private Sub CMD_QuickEdit(mode As Boolean)
    If mode Then
      ct.QuickEditMode = True
      ButtonItemQuickEdit.Checked = True
      CLog.WriteLog("QuickEditMode = $True")
    Else
      ' When turning quick edit off, the selection is checked while the mode is still on and the
      ' mode is cleared last. The setting is persisted for both states.
      ButtonItemQuickEdit.Checked = False
      CLog.WriteLog("QuickEditMode = $False")
      ct.CheckForSelection(True)
      ct.QuickEditMode = False
    End If
    UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled, mode)
  End Sub

  Private Sub CMD_AutoBuffer(mode As Boolean)
    If mode Then
      ct.canAutoAdjust = True
      CLog.WriteLog("AutoAdjustSize = $True")
    Else
      ct.canAutoAdjust = False
      CLog.WriteLog("AutoAdjustSize = $False")
    End If

  End Sub

  ''' <summary>
  ''' DoEvents lets pending messages run first. The buffer width is then set to the visible window
  ''' width and the height is kept, so a 200x3000 buffer in a 120-column window becomes 120x3000.
  ''' </summary>
  Public Sub ShrinkToFit()
    Application.DoEvents()
    Dim s As Size = ct.BufferSize
    s.Width = ct.WindowSize.Width
    ct.BufferSize = s
    ct.UpdateSize(False)
    ct.AdjustBlank()
  End Sub

  ''' <summary>
  ''' Intellisense mode 0: intellisense and the menu are both off. The mode is persisted, and
  ''' ApplySettings reads it back on the next apply.
  ''' </summary>
  Friend Sub UseMenu1()
    If InvokeRequired Then
      Me.Invoke(New _UseMenu1(AddressOf UseMenu1))
      Exit Sub
    End If
    PlusHost1.UseIntellisense = False
    PlusHost1.MOWMenuEnabled = False
    UserControlVar._mowCurrentHandler = False
    CLog.WriteLog("IntellisenseMode = 0")
    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, 0)
  End Sub

  ''' <summary>
  ''' Sets only _mowCurrentSetting. _mowCurrentHandler is set separately by the UseMenu methods.
  ''' </summary>
  Public Sub EnableMOW(ByVal mode As Boolean)
    If mode Then
      UserControlVar._mowCurrentSetting = True
    Else
      UserControlVar._mowCurrentSetting = False
    End If
  End Sub

  ''' <summary>
  ''' Intellisense mode 1: the menu and intellisense are both on, and the handler flag is set.
  ''' </summary>
  Public Sub UseMenu2()
    If InvokeRequired Then
      Me.Invoke(New _UseMenu2(AddressOf UseMenu2))
      Exit Sub
    End If
    PlusHost1.MOWMenuEnabled = True
    PlusHost1.UseIntellisense = True
    UserControlVar._mowCurrentHandler = True
    CLog.WriteLog("IntellisenseMode = 1")
    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, 1)
  End Sub

  ''' <summary>
  ''' Intellisense mode 2: intellisense is on without the menu, and the handler flag is cleared.
  ''' </summary>
  Friend Sub UseMenu3()
    If InvokeRequired Then
      Me.Invoke(New _UseMenu3(AddressOf UseMenu3))
      Exit Sub
    End If
    PlusHost1.MOWMenuEnabled = False
    PlusHost1.UseIntellisense = True


    UserControlVar._mowCurrentHandler = False
    CLog.WriteLog("IntellisenseMode = 2")
    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, 2)
  End Sub

  ''' <summary>
  ''' Sets the console trigger and persists it as AutomaticIntellisense. ApplySettings reads that
  ''' same setting back into both UseIntellisense and ListenTrigger.
  ''' </summary>
  Friend Sub SetListenTrigger(mode As Boolean)
    If InvokeRequired Then
      Me.Invoke(New _setListenTrigger(AddressOf SetListenTrigger), mode)
      Exit Sub

    End If
    ct.ListenTrigger = mode
    UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense, mode)
  End Sub

  Friend Sub ShowPSSettings(index As Integer)
    If InvokeRequired Then
      Me.Invoke(New _ShowPSSettings(AddressOf ShowPSSettings), index)
      Exit Sub
    End If
    ' bSetHandler is reset before the dialog opens, so only a change made in this session resets
    ' the break handler. Afterwards all settings are reapplied and saved to "Default", whatever
    ' the SaveSettings option says.
    dlgGeneralOptions.SelectIndex(index)
    dlgGeneralOptions.Mainform = Me
    dlgGeneralOptions.bSetHandler = False
    dlgGeneralOptions.ShowDialog()
    If dlgGeneralOptions.bSetHandler Then
      resetBreakHandler()
    End If
    dlgGeneralOptions.Close()
    ApplySettings()
    UserSettingValues._SaveUserSettings("Default")
  End Sub

  ''' <summary>
  ''' Removes the existing break handler before setting it again.
  ''' </summary>
  Friend Sub resetBreakHandler()
    PlusHost1.PSPlusHost.removeBreakHandler()
    PlusHost1.PSPlusHost.setBreakHandler()
  End Sub

  Friend Sub openWebPage(url As String)
    If InvokeRequired Then
      Me.Invoke(New _openWebPage(AddressOf openWebPage), url)
    Else
      Try
        ' Process.Start opens the URL with the system handler. If that throws, the URL is copied
        ' to the clipboard and the user is told.
        Process.Start(url)
      Catch ex As Exception
        Clipboard.Clear()
        Clipboard.SetText(url)
        meMessageBox(String.Format("Unable to open this web page: {0}. Your browser may be disabled. The URL has been copied to your clipboard.", url), "Web Browser Unavailable", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, False)
      End Try
    End If
  End Sub

  Friend Sub Show_DialogFileAssoc()
    ' Administrators see the file-association dialog. Others relaunch this executable elevated
    ' with "-file".
    If GlobalVars.isAdmin Then
      Dim fas = New dlgAssociateFiles
      fas.ShowDialog()
      fas = Nothing
    Else
      RunElevated(Application.ExecutablePath, "-file")
    End If
  End Sub

#End Region

#End Region

End Class
