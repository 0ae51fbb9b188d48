Imports System.Management.Automation
Imports DevComponents.DotNetBar

Class Test

    Shared Sub Main()
        MsgBox("Hello")
        Console.Write("Hello")
    End Sub

End Class

Namespace ClientObjects
''' <summary>
''' This is the root object handed to scripts. Each member object is created once per HostController
''' and reused.
''' </summary>
Class HostController
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus Options.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus Options.")> _
    Public Options As PSPOptions = New PSPOptions()
    ''' <summary>
    ''' Contains methods and properties for managing the Code Editor tabs.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing the Code Editor tabs.")> _
    Public Tabs As PSPTabCollection = New PSPTabCollection()
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus Console.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus Console.")> _
    Public Console As PSPConsole = New PSPConsole()
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus QuickClick Library.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus QuickClick Library.")> _
    Public SolutionSets As PSPSolutionSetCollection = New PSPSolutionSetCollection
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus Remoting Configurations.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus Remoting Configurations.")> _
    Public RemotingConfigurations As PSPRemotingConfigurationCollection = New PSPRemotingConfigurationCollection
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus System Explorer Plugins.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus System Explorer Plugins.")> _
    Public Plugins As PSPPluginCollection = New PSPPluginCollection()
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus SQL Explorer Plugins.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus SQL Explorer Plugins.")> _
    Public SQLPlugin As New PSPSQLPlugin
    ''' <summary>
    ''' Contains properties and methods for managing PowerShell Plus SQL Explorer Result.
    ''' </summary>
    <ComponentModel.Description("Contains properties and methods for managing PowerShell Plus SQL Explorer Result.")> _
    Public SQLResult As New PSPSQLResult

    ''' <summary>
    ''' Gets or sets a property that represents a PSCredential object.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that represents a PSCredential object.")> _
    Public Property PSCredential() As PSCredential
        Get
            ' The credential is held in storeCredential. The setter writes it there with no
            ' validation, and Nothing is accepted.
            Return storeCredential
        End Get
        Set(ByVal value As PSCredential)
            storeCredential = value
        End Set
    End Property
    ''' <summary>
    ''' Gets a property that represents the PowerShell version.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the PowerShell version.")> _
    Public ReadOnly Property PSVersion() As Version
        Get
            If (GlobalVars.PSVersion Is Nothing) Then
                ' If the PowerShell version has not been set, this reports 1.0 rather than
                ' Nothing, so scripts always get a Version object.
                Return (New Version(1, 0))
            Else
                Return GlobalVars.PSVersion
            End If


        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents a public name for PowerShellPlus.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents a public name for PowerShellPlus.")> _
    Public ReadOnly Property PublicName() As String
        Get
            ' This name is fixed and does not depend on any setting.
            Return "psplus"
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents if the currently logged in user is an Administrator.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents if the currently logged in user is an Administrator.")> _
    Public ReadOnly Property isAdmin() As Boolean
        Get
            ' The value comes from the main application's _isAdmin flag and is read each time.
            Return _mainapp._isAdmin
        End Get
    End Property
    ''' <summary>
    ''' Display a custom Confirmation message box dialog.
    ''' </summary>
    <ComponentModel.Description("Display a custom Confirmation message box dialog.")> _
    Public Function Confirm(ByVal message As String, ByVal title As String, ByVal payload() As Object) As Boolean
        ' This collects each payload item as its own line, shown under the message after a blank
        ' line. For example, message "Delete?" with payload {"a.ps1", 3} shows "Delete?", a blank
        ' line, "a.ps1" and then "3".
        Dim secmessage As String = ""
        Dim pobj As Object
        Try
            ' If payload is Nothing, For Each throws, or if an item is Nothing its ToString
            ' throws. The exception is logged, and the dialog still opens with whatever lines were
            ' collected before the failure.
            For Each pobj In payload
                secmessage = secmessage & (pobj).ToString & vbCrLf
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' Only Yes returns True. No leaves the function without a Return statement, so it returns
        ' the default False.
        If MessageBoxEx.Show(message & vbCrLf & vbCrLf & secmessage, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Run an elevated copy of PowerShellPlus.
    ''' </summary>
    <ComponentModel.Description("Run an elevated copy of PowerShellPlus.")> _
    Public Sub RunElevated()
        ' Elevating is refused when the user is already an administrator, so a second elevated
        ' copy is never started from here.
        If isAdmin Then
            Throw New Exception("You are already running as an Administrator. Running an elevated copy of PowerShellPlus is not necessary.")
        End If
        ' This relaunches the current executable with no command-line arguments.
        _mainapp.RunElevated(Application.ExecutablePath, "")
    End Sub
    ''' <summary>
    ''' Opens the PowerShell.com forums web page.
    ''' </summary>
    <ComponentModel.Description("Opens the PowerShell.com forums web page.")> _
    Public Sub ShowDiscussion()
        _mainapp.openWebPage("http://powershell.com/cs/forums/default.aspx?GroupID=9")
    End Sub
    ''' <summary>
    ''' Show PowerShellPlus Options tab.
    ''' </summary>
    <ComponentModel.Description("Show PowerShellPlus Options tab.")> _
    Public Sub ShowPSPSettings(ByVal index As Int32)
        ' Settings pages are numbered 0 through 9, both ends inclusive. For example, 9 opens the
        ' last page and 10 throws before the main app is called.
        If index < 0 Or index > 9 Then
            Throw New Exception("Invalid argument. Specify a number between 0 and 9.")
        End If

        _mainapp.ShowPSSettings(index)
    End Sub
    ''' <summary>
    ''' Open a file in a PowerShellPlus editor.
    ''' </summary>
    <ComponentModel.Description("Open a file in a PowerShellPlus editor.")> _
    Public Sub OpenFile(ByVal path As String)
        _mainapp.Invoke(New _OpenFile(AddressOf _mainapp.OpenFile), path)
    End Sub

    Public Delegate Sub _CreateNewFile(ByVal [extension] As String, ByVal Title As String, ByVal tooltip As String)
    Public Delegate Sub _CreateNewPSScript()
    Public Delegate Sub _OpenFile(ByVal path As String)
End Class

''' <summary>
''' Groups the option categories. Each group is created once, together with its PSPOptions instance.
''' </summary>
Class PSPOptions
    ''' <summary>
    ''' Contains methods and properties for managing Startup options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing Startup options.")> _
    Public Startup As New PSPStartupOptions
    ''' <summary>
    ''' Contains methods and properties for managing AutoCompletion options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing AutoCompletion options.")> _
    Public AutoCompletion As New PSPAutoCompletionOptions
    ''' <summary>
    ''' Contains methods and properties for managing Console options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing Console options.")> _
    Public Console As New PSPConsoleOptions
    ''' <summary>
    ''' Contains methods and properties for managing Editor options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing Editor options.")> _
    Public Editor As New PSPEditorOptions
    ''' <summary>
    ''' Contains methods and properties for managing User Setting options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing User Setting options.")> _
    Public UserSettings As New PSPUserSettingsOptions
    ''' <summary>
    ''' Contains methods and properties for managing QuickClick Library options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing QuickClick Library options.")> _
    Public Library As New PSPQCLibraryOptions
    ''' <summary>
    ''' Contains methods and properties for managing Email options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing Email options.")> _
    Public Email As New PSPEmailOptions
    ''' <summary>
    ''' Contains methods and properties for managing Collaboration options.
    ''' </summary>
    <ComponentModel.Description("Contains methods and properties for managing Collaboration options.")> _
    Public Collaboration As New PSPCollaborationOptions
End Class

''' <summary>
''' Startup options exposed to scripts. Apart from CrossScriptDebugging, each property only reads
''' the current user setting.
''' </summary>
Class PSPStartupOptions
    ''' <summary>
    ''' Gets or sets a property that determines if Load User Settings is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Load User Settings is on or off.")> _
    Public ReadOnly Property LoadUserSettings() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.LoadSettings)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if Autosize Horizontal Screen Buffer is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Autosize Horizontal Screen Buffer is on or off.")> _
    Public ReadOnly Property AutosizeHorizontalScreenBuffer() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoSizeHorizontal)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if Start In MiniMode is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Start In MiniMode is on or off.")> _
    Public ReadOnly Property StartInMiniMode() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MiniModeOnOFF)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if ExecutionPolicy Test is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if ExecutionPolicy Test is on or off.")> _
    Public ReadOnly Property EnableExecutionPolicyTest() As Boolean
        Get
            ' The stored setting is the opposite flag, DoNotAskExecutionPolicy, so it is inverted
            ' here. A stored True means the test is disabled.
            Return Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskExecutionPolicy)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if Save User Settings is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Save User Settings is on or off.")> _
    Public ReadOnly Property SaveUserSettings() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveSettings)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that turns the debug automatic script loading on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that turns the debug automatic script loading on or off.")> _
    Public Property CrossScriptDebugging() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticLoading)
        End Get
        Set(ByVal value As Boolean)
            ' CrossScriptDebugging is the only startup option scripts can write. It stores
            ' straight into the AutomaticLoading setting.
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutomaticLoading, value)
        End Set
    End Property
    Public Delegate Sub _ApplySettings()
End Class
Class PSPAutoCompletionOptions

    ''' <summary>
    ''' Gets or sets a property that determines if auto invoke code completion is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if auto invoke code completion is on or off.")> _
    Public Property AutoInvokeCodeCompletion() As Boolean
        Get
            ' The getter reads ListenTrigger directly, but the setter goes through
            ' SetListenTrigger on the main app instead of assigning the field.
            Return _mainapp.ct.ListenTrigger
        End Get
        Set(ByVal value As Boolean)
            _mainapp.SetListenTrigger(value)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the Code Completion behavior (0=Never discard text, 1=Discard text if not seperated by spaces, 2=Discard text on right side of current cursor position).
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Code Completion behavior (0=Never discard text, 1=Discard text if not seperated by spaces, 2=Discard text on right side of current cursor position).")> _
    Public Property SetAutoCompleteBehavior() As Int32
        Get
            Dim myvalue As Integer = 0
            ' The value is read within the range 0 to 2, the three discard modes in the
            ' description. The initial 0 is the lower bound and is returned if the call leaves
            ' myvalue unchanged.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.DiscardMode, myvalue, 0, 2)
            Return myvalue
        End Get
        Set(ByVal value As Int32)
            ' This setter always throws, so from a script the behavior can only be read.
            Throw New Exception("Method is not supported.")
        End Set
    End Property
    Public Delegate Sub _ApplySettings()
End Class
''' <summary>
''' The console options are read-only views of the user settings.
''' </summary>
Class PSPConsoleOptions
    ''' <summary>
    ''' Gets or sets a property that determines if QuickEdit is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if QuickEdit is on or off.")> _
    Public ReadOnly Property EnableQuickEdit() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if Easy Form Move is on or off.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Easy Form Move is on or off.")> _
    Public ReadOnly Property EnableEasyFormMove() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EnableFormMove)
        End Get
    End Property
    Public Delegate Sub _ApplySettings()
End Class
''' <summary>
''' Editor options are read-only views of the user settings. Numeric values are read within fixed
''' ranges.
''' </summary>
Class PSPEditorOptions
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor uses variable width fonts.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor uses variable width fonts.")> _
    Public ReadOnly Property UseVariableWidthFonts() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseVariableWidthFonts)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor auto saves documents.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor auto saves documents.")> _
    Public ReadOnly Property AutoSave() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoSaveDocuments)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the Editor auto save interval.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor auto save interval.")> _
    Public ReadOnly Property AutoSaveInterval() As Int32
        Get
            Dim myvalue As Integer = 1
            ' The interval is read within the range 1 to 60, starting from the lower bound 1.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.AutoSaveInterval, myvalue, 1, 60)
            Return myvalue
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor auto corrects syntax errors.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor auto corrects syntax errors.")> _
    Public ReadOnly Property AutoCorrectSyntaxErrors() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines if the Editor using a TimeStamp server when code signing scripts.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor using a TimeStamp server when code signing scripts.")> _
    Public ReadOnly Property UseTimestampServer() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTimestampServer)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the TimeStamp server URL to use when code signing scripts.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the TimeStamp server URL to use when code signing scripts.")> _
    Public ReadOnly Property TimestampUrl() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.TimestampServer)
        End Get
    End Property


    ''' <summary>
    ''' Gets or sets a property that determines if the Editor uses line numbering.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor uses line numbering.")> _
    Public ReadOnly Property LineNumbering() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSLineNumbering)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor word wraps.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor word wraps.")> _
    Public ReadOnly Property WordWrap() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSWordWrap)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Console buffer is allowed to grow dynamically.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Console buffer is allowed to grow dynamically.")> _
    Public ReadOnly Property ShowWhitespace() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitespace)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor displays line ends.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor displays line ends.")> _
    Public ReadOnly Property ShowLineEnds() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowLineEndings)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines if the Editor auto corrects keyword case.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor auto corrects keyword case.")> _
    Public ReadOnly Property AutoCorrectKeywordCase() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DontAutoCaseCorrect)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines if the Editor displays tabs.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor displays tabs.")> _
    Public ReadOnly Property ShowTabs() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitetabs)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor converts tabs to spaces.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor converts tabs to spaces.")> _
    Public ReadOnly Property ConvertTabsToSpaces() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines the Editor tab size.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor tab size.")> _
    Public ReadOnly Property TabSize() As Int32
        Get
            Dim myvalue As Integer = 1
            ' The tab size is read within the range 1 to 9, starting from 1.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.TabSize, myvalue, 1, 9)
            Return myvalue
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the Editor uses templates.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Editor uses templates.")> _
    Public ReadOnly Property UseTemplates() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTemplates)
        End Get
    End Property


    ''' <summary>
    ''' Gets or sets a property that determines the Editor font face.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor font face.")> _
    Public ReadOnly Property FontFace() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the Editor font size (Valid range: 6 - 30).
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor font size (Valid range: 6 - 30).")> _
    Public ReadOnly Property FontSize() As Int32
        Get
            Dim myvalue As Integer = 6
            ' The font size is read within the range 6 to 30. The initial 6 matches the lower
            ' bound in the description.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, myvalue, 6, 30)
            Return myvalue
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the Editor tab size (Valid range: 0 - 16.)
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor tab size (Valid range: 0 - 16.)")> _
    Public ReadOnly Property FontStyle() As Int32
        Get
            Dim myvalue As Integer = 0
            ' The font style is read as an integer within the range 0 to 16, starting from 0.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, myvalue, 0, 16)
            Return myvalue
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the Editor encoding (Valid values: Default, Unicode, Unicode (Big-Endian), Unicode (UTF-8)
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the Editor encoding (Valid values: Default, Unicode, Unicode (Big-Endian), Unicode (UTF-8)")> _
    Public ReadOnly Property Encoding() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.Encoding)
        End Get
    End Property
    Public Delegate Sub _ApplySettings()
End Class

''' <summary>
''' The user-setting options are read-only. The proxy port is returned as a string, as stored.
''' </summary>
Class PSPUserSettingsOptions
    ''' <summary>
    ''' Gets or sets a property that determines if the user docking settings are saved.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the user docking settings are saved.")> _
    Public ReadOnly Property SaveDocking() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveDock)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the user window position and size is saved.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the user window position and size is saved.")> _
    Public ReadOnly Property SaveWindowPositionAndSize() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveWindowPosition)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the user history is saved.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the user history is saved.")> _
    Public ReadOnly Property SaveHistory() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the user alias settings are saved.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the user alias settings are saved.")> _
    Public ReadOnly Property SaveNewAliases() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveAlias)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if the user proxy setting is used.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the user proxy setting is used.")> _
    Public ReadOnly Property UseProxyServer() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.IsProxyServer)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the user proxy server address to use.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the user proxy server address to use.")> _
    Public ReadOnly Property ProxyAddress() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyServer)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the user proxy port to use.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the user proxy port to use.")> _
    Public ReadOnly Property ProxyPort() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPort)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines the user proxy user name to use.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the user proxy user name to use.")> _
    Public ReadOnly Property ProxyUserName() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyUser)
        End Get
    End Property

    Public Delegate Sub _ApplySettings()
End Class

''' <summary>
''' The QuickClick Library options are read-only views of the user settings.
''' </summary>
Class PSPQCLibraryOptions
    ''' <summary>
    ''' Gets or sets a property that determines if Library item is executed when selecting the ENTER key.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Library item is executed when selecting the ENTER key.")> _
    Public ReadOnly Property ExecuteOnEnter() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnEnter)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if Library item is executed when DOUBLE CLICKING the mouse.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if Library item is executed when DOUBLE CLICKING the mouse.")> _
    Public ReadOnly Property ExecuteOnDoubleClick() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnDoubleClick)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if a warning message is displayed when executing a Library item.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if a warning message is displayed when executing a Library item.")> _
    Public ReadOnly Property ShowExecutionWarningOnStartup() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning)
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines if a warning message is displayed when downloading scripts to the Library.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if a warning message is displayed when downloading scripts to the Library.")> _
    Public ReadOnly Property InsertScriptWithoutNotification() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskDownloadScript)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines if the Output to Grid View is used when executing Library scripts.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the Output to Grid View is used when executing Library scripts.")> _
    Public ReadOnly Property UseOutGridView() As Boolean
        Get
            Return UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)
        End Get
    End Property

    Public Delegate Sub _ApplySettings()
End Class

''' <summary>
''' The e-mail options read and write SMTPProvider directly. They are persisted only when
''' UpdateSettings is called.
''' </summary>
Class PSPEmailOptions
    ''' <summary>
    ''' Gets or sets a property that determines the sender name.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the sender name.")> _
    Public Property SenderName() As String
        Get
            Return SMTPProvider.SenderName.ToString
        End Get
        Set(ByVal value As String)
            ' The sender name is stored without validation. Only the address and server name are
            ' checked.
            SMTPProvider.SenderName = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the sender email address.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the sender email address.")> _
    Public Property SenderEmailAddress() As String
        Get
            Return SMTPProvider.SenderEmailAddress.ToString
        End Get
        Set(ByVal value As String)
            ' Only an address that passes IsMailAddressValid is stored. Everything else reaches
            ' the exception below, and the old address stays in place.
            If IsMailAddressValid(value) Then
                SMTPProvider.SenderEmailAddress = value
                Exit Property
            End If
            Throw New Exception("Invalid setting. Specify a valid email address.")
        End Set
    End Property
    ''' <summary>
    ''' Shared, so the address check can be used without an instance, as the SenderEmailAddress
    ''' setter does.
    ''' </summary>
    Public Shared Function IsMailAddressValid(ByVal value As String) As Boolean
        Dim result As Boolean = False
        Try
            ' The MailAddress constructor throws on null, empty or malformed input, so reaching
            ' the next line means the address parsed. For example, "user@host" parses and "user"
            ' does not. The parsed object itself is not kept.
            Dim addr As System.Net.Mail.MailAddress = New System.Net.Mail.MailAddress(value)
            result = True
        Catch
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Gets or sets a property that determines the SMTP server address.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the SMTP server address.")> _
    Public Property SMTPServerAddress() As String
        Get
            Return SMTPProvider.ServerName.ToString
        End Get
        Set(ByVal value As String)
            ' In Visual Basic, comparing with "" is also True for Nothing, so a null server name
            ' is rejected as well as an empty one.
            If value = "" Then
                Throw New Exception("Invalid setting. Specify a non-empty string.")
            End If
            SMTPProvider.ServerName = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the timeout in seconds.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the timeout in seconds.")> _
    Public Property Timeout() As String
        Get
            Return SMTPProvider.Timeout.ToString
        End Get
        Set(ByVal value As String)
            ' The string value is compared to the numbers, so it is converted to a number first.
            ' For example, "30" passes and CInt stores 30. "2.5" also passes, and CInt rounds it
            ' to 2. Anything below 1 or above 1000 falls through to the exception.
            If (1 <= value And value <= 1000) Then
                SMTPProvider.Timeout = CInt(value)
                ' Leaving the property here skips the exception below, which only out-of-range
                ' values reach.
                Exit Property
            End If
            Throw New Exception("Invalid setting. Specify a value between 1 and 1000.")
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a property that determines the logon user name.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the logon user name.")> _
    Public Property LogonUserName() As String
        Get
            Return SMTPProvider.UserName.ToString
        End Get
        Set(ByVal value As String)
            SMTPProvider.UserName = value
        End Set
    End Property
    ''' <summary>
    ''' Sets a property that determines the logon user password.
    ''' </summary>
    <ComponentModel.Description("Sets a property that determines the logon user password.")> _
    Public WriteOnly Property LogonPassword() As String
        Set(ByVal value As String)
            SMTPProvider.Password = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines the port.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the port.")> _
    Public Property Port() As Int32
        Get
            ' The port is converted to text and back with CInt, so the script receives an Int32.
            Return CInt(SMTPProvider.Port.ToString)
        End Get
        Set(ByVal value As Int32)
            Dim cvalue As String = value
            Dim tvalue As Integer = 0
            If Not Int32.TryParse(cvalue, tvalue) Then
                Throw New Exception("Invalid setting. Specify a value of 0 or greater.")
            End If
            ' Zero is accepted. Only negative ports are rejected.
            If value < 0 Then
                Throw New Exception("Invalid setting. Specify a value of 0 or greater.")
            End If
            SMTPProvider.Port = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines if the email server requires authentication.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines if the email server requires authentication.")> _
    Public Property RequiresAuthentication() As Boolean
        Get
            Return SMTPProvider.RequiresAuthentication.ToString
        End Get
        Set(ByVal value As Boolean)
            SMTPProvider.RequiresAuthentication = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a property that determines whether or not to use SSL encryption.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines whether or not to use SSL encryption.")> _
    Public Property useSSL() As Boolean
        Get
            Return SMTPProvider.useSSL.ToString
        End Get
        Set(ByVal value As Boolean)
            SMTPProvider.useSSL = value
        End Set
    End Property

    ''' <summary>
    ''' Updates email option settings.
    ''' </summary>
    <ComponentModel.Description("Updates email option settings.")> _
    Public Sub UpdateSettings()
        Dim settings As String = ""
        settings = settings & SMTPProvider.SenderName.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.SenderEmailAddress.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.ServerName.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.Timeout.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.UserName.ToString & "|ESSetting|"
        ' The password is part of the stored string. It is set only through the write-only
        ' LogonPassword property and is never returned by a getter here.
        settings = settings & SMTPProvider.Password.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.Port.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.RequiresAuthentication.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.ProviderName.ToString & "|ESSetting|"
        settings = settings & SMTPProvider.useSSL.ToString & "|ESSetting|"
        ' The whole joined string is passed through ClassEncrypt.Encrypt before it is stored under
        ' EmailSetting, so only the encrypted form is stored. Setting the individual properties
        ' changes SMTPProvider only; nothing is stored until this method runs.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EmailSetting, ClassEncrypt.Encrypt(settings))
    End Sub

End Class

Class PSPCollaborationOptions

    ''' <summary>
    ''' Gets or sets a property that determines the default network share to use.
    ''' </summary>
    <ComponentModel.Description("Gets or sets a property that determines the default network share to use.")> _
    Public ReadOnly Property DefaultNetworkShare() As String
        Get
            Return UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)
        End Get
    End Property

    Public Delegate Sub _ApplySettings()
End Class

''' <summary>
''' Works on GlobalVars._CurrentEditor, the editor in the selected tab. The caret and text getters
''' handle a missing editor; the other members use it directly.
''' </summary>
Class PSPEditor
    ''' <summary>
    ''' Gets a property that represents the current caret column in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the current caret column in the selected Editor.")> _
    Public ReadOnly Property CaretColumn() As Integer
        Get
            ' -1 marks "no current editor". It is returned before the editor is touched, so
            ' reading the caret never dereferences Nothing.
            If (GlobalVars._CurrentEditor Is Nothing) Then
                Return -1
            End If
            ' The column is the caret's CharacterColumn in the current editor.
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.Caret.CharacterColumn
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents the current caret line in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the current caret line in the selected Editor.")> _
    Public ReadOnly Property CaretLine() As Integer
        Get
            ' -1 marks "no current editor", as it does in CaretColumn.
            If (GlobalVars._CurrentEditor Is Nothing) Then
                Return -1
            End If
            ' The line comes from DisplayDocumentPosition, the caret's position as shown in the
            ' view.
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.Caret.DisplayDocumentPosition.Line
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents the current line count in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the current line count in the selected Editor.")> _
    Public ReadOnly Property LineCount() As Integer
        Get
            ' -1 means no editor is selected. A document that is open always reports its own line
            ' count.
            If (GlobalVars._CurrentEditor Is Nothing) Then
                Return -1
            End If
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.Document.Lines.Count()
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents the selected text in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the selected text in the selected Editor.")> _
    Public ReadOnly Property SelectedText() As String
        Get
            If (GlobalVars._CurrentEditor Is Nothing) Then
                ' With no current editor, this message text is returned as the value instead of an
                ' exception being thrown.
                Return "Object reference not set to an instance of an object."
            End If
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.SelectedView.SelectedText
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents the text in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the text in the selected Editor.")> _
    Public ReadOnly Property Text() As String
        Get
            If (GlobalVars._CurrentEditor Is Nothing) Then
                ' With no current editor, this returns the same message text as SelectedText
                ' instead of throwing.
                Return "Object reference not set to an instance of an object."
            End If
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.Document.Text
        End Get
    End Property
    ''' <summary>
    ''' Gets a property that represents the run type in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Gets a property that represents the run type in the selected Editor.")> _
    Public Property RunType() As String
        Get
            If (GlobalVars._CurrentEditor Is Nothing) Then
                Return "Object reference not set to an instance of an object."
            End If
            ' Only a PSEditorControl has a run type. Any other editor reports "None", whatever the
            ' ScriptDotSource setting is.
            If TypeOf GlobalVars._CurrentEditor Is PSEditorControl Then
                ' "Global" means the script is dot-sourced; otherwise it runs "Isolated".
                If (UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource) = True) Then
                    Return "Global"
                End If
                Return "Isolated"
            End If
            Return "None"
        End Get
        Set(ByVal value As String)
            ' Only "Global" and "Isolated" change the ScriptDotSource setting. Any other value,
            ' including "None", leaves it unchanged and raises no error.
            If value = "Global" Then
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, True)
            End If
            If value = "Isolated" Then
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, False)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get the line length of a given line in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Get the line length of a given line in the selected Editor.")> _
    Public Function GetLineLength(ByVal lineNumber As Integer) As Integer
        ' Scripts pass 1-based line numbers, and Document.Lines is indexed from 0. For example,
        ' lineNumber 1 reads Lines(0). A value of 0 or less becomes negative and reaches the
        ' exception.
        lineNumber -= 1 ' to be consistent with line 0 based numbering.
        If lineNumber >= 0 Then
            Return GlobalVars._CurrentEditor.SyntaxEditorMain.Document.Lines(lineNumber).Length
        End If
        Throw New Exception("Invalid argument. Specify an argument representing a lineNumber greater than 0.")
    End Function
    ''' <summary>
    ''' Inserts text in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Inserts text in the selected Editor.")> _
    Public Function InsertText(ByVal startLine As Integer, ByVal startColumn As Integer, ByVal text As String)
        Dim insertPosition As ActiproSoftware.SyntaxEditor.DocumentPosition = New ActiproSoftware.SyntaxEditor.DocumentPosition(startLine, startColumn)
        ' The caret is moved first because the insert on the next line goes through SelectedView,
        ' which places the text at the caret. Swapping these two steps would insert at the old
        ' caret position.
        GlobalVars._CurrentEditor.SyntaxEditorMain.Caret.DisplayPosition = insertPosition
        GlobalVars._CurrentEditor.SyntaxEditorMain.SelectedView.InsertText(text, True)
    End Function
    ''' <summary>
    ''' Sets the caret position in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Sets the caret position in the selected Editor.")> _
        Public Function SetCaretPosition(ByVal lineNumber As Integer, ByVal columnNumber As Integer)
        Dim myCaretPosition As ActiproSoftware.SyntaxEditor.DocumentPosition = New ActiproSoftware.SyntaxEditor.DocumentPosition(lineNumber, columnNumber)
        GlobalVars._CurrentEditor.SyntaxEditorMain.Caret.DisplayPosition = myCaretPosition
    End Function
    ''' <summary>
    ''' Sets focus in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Sets focus in the selected Editor.")> _
    Public Sub Focus()
        If Not GlobalVars._CurrentEditor Is Nothing Then
            ' Invoke runs Focus on the thread that owns the editor control. Calling Focus directly
            ' from the script's thread would not go through the control's UI thread.
            GlobalVars._CurrentEditor.SyntaxEditorMain.Invoke(New _Focus(AddressOf GlobalVars._CurrentEditor.SyntaxEditorMain.Focus))
        Else
            ' A tab without an editor leaves _CurrentEditor as Nothing. Here that is reported as
            ' an exception rather than ignored.
            Throw New Exception("Current tab selected does not have editor. This method only applies to EmbeddedFile and File Editor types.")
        End If

    End Sub
    ''' <summary>
    ''' Selects text from the startLine/startColumn to the endLine/endColumn in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Selects text from the startLine/startColumn to the endLine/endColumn in the selected Editor.")> _
    Public Function [Select](ByVal startLine As Integer, ByVal startColumn As Integer, ByVal endLine As Integer, ByVal endColumn As Integer)
        ' The caret is placed at the start position, and the selection is then extended from
        ' there to the end position.
        GlobalVars._CurrentEditor.SyntaxEditorMain.Caret.DocumentPosition = New ActiproSoftware.SyntaxEditor.DocumentPosition(startLine, startColumn)
        GlobalVars._CurrentEditor.SyntaxEditorMain.SelectedView.SelectToDocumentPosition(New ActiproSoftware.SyntaxEditor.DocumentPosition(endLine, endColumn))
    End Function
    ''' <summary>
    ''' Runs the current script in the selected Editor.
    ''' </summary>
    <ComponentModel.Description("Runs the current script in the selected Editor.")> _
    Public Sub RunScript()
        ' The tempdotsource flag is raised only for the duration of StartScript and is cleared
        ' right after it. The set, start, clear order must stay, so the flag is True only while
        ' this script is starting.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.tempdotsource, True)
        Try
            GlobalVars._CurrentEditor.StartScript()
        Finally
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.tempdotsource, False)
        End Try
    End Sub
    ''' <summary>
    ''' _Focus is the delegate passed to Invoke in Focus.
    ''' </summary>
    Public Delegate Sub _Focus()
    Public Delegate Sub _SetCaretPosition(ByVal lineNumber As Integer, ByVal columnNumber As Integer)
    Public Delegate Sub _InsertText(ByVal lineNumber As Integer, ByVal columnNumber As Integer, ByVal text As String)
    Public Delegate Sub _SetProperty(ByVal svalue As String)
    Public Delegate Sub _RunScript()
    Public Delegate Sub _Select(ByVal startLine As Integer, ByVal startColumn As Integer, ByVal endLine As Integer, ByVal endColumn As Integer)
End Class
End Namespace
