Imports System.Runtime.InteropServices
Imports System.Data
Partial Friend Module GlobalVars
    ''' <summary>
    ''' All initializers in this module, across both partial files, run together the first time any
    ''' member is used. That also builds the dialog, splash form, snippet folders and solutions
    ''' dataset below.
    ''' </summary>
    Friend bFirstRun As Boolean = False
    Friend _LastqcOpened As String = "" 'keep the last saved QuickClick
    ''' <summary>
    ''' These are shared instances; disposing either one breaks every control still drawing with it.
    ''' </summary>
    Friend globalfont1 As New Font("Tahoma", 7)
    Friend globalfont2 As New Font("Lucida Console", 10)
    Friend psHome As String = ""
    ''' <summary>
    ''' Separate from _appVersion, which holds the full assembly version string.
    ''' </summary>
    Friend appVersion As Integer = 3
    ''' <summary>
    ''' FolderFactory builds the cache and manpage folder names from Major, e.g. version 5.1 gives
    ''' PS5. With this starting value it gives PS1.
    ''' </summary>
    Friend PSVersion As New Version("1.0.0.0") 'keep the version of powershell
    Friend storeCredential As System.Management.Automation.PSCredential = Nothing
    Friend SMTPProvider As NotificationProvider = New NotificationProvider()
    Friend RemoteExecuteDlg As dlgExecute = New dlgExecute 'remote  execute dialog form


    Friend _diagnoselog As Boolean = False
    Friend _diagnoseskipprofile As Boolean = False

    ''Splash screen class is never referenced, but it loads the splash screen image
    Friend splash As SplashScreen1 = New SplashScreen1
    Friend QuickClickShortcut As New Dictionary(Of Guid, String)
    ''' <summary>
    ''' Keyed the opposite way to QuickClickShortcut and, unlike it, not created here, so it is
    ''' Nothing until assigned.
    ''' </summary>
    Friend QuickClickShortcutRef As Dictionary(Of String, Guid)
    Friend historyfile As String = "" 'temporary state to hold the history file
    Friend aliasfile As String = "" 'temporary state to hold the alias file
    Friend keyfilename1 As String = ""
    Friend keyfilename2 As String = ""
    Friend loadedAsm As New SortedDictionary(Of String, Type) 'check to see which DLL is loaded via the module command and store the results here
    ''' <summary>
    ''' controls the current execution of the script
    ''' </summary>
    ''' <remarks></remarks>
    Friend manualEvent As New System.Threading.ManualResetEvent(False)
    ''' <summary>
    ''' controls the current execution of the script
    ''' </summary>
    ''' <remarks></remarks>
    Friend editorEvent As New System.Threading.ManualResetEvent(False)
    ''' <summary>
    ''' controls the idle state of console
    ''' </summary>
    ''' <remarks></remarks>
    Friend idleEvent As New System.Threading.ManualResetEvent(False)
    Friend isScriptExecuting As Boolean = False
    Friend doLog As Boolean = False 'Do logging against development log file
    Friend codecompletiondialogvisible As Boolean = False
    Friend isRawMatchSet As Boolean = False '-Predictor Module
    Friend isRawMatchSetIconIndex As String = "" 'last iconindex for rawmatch
    Friend _nodeactivate As Boolean = False

    Public updaterestart As Boolean = False
    Public quickCloseKey As String = "" 'determine if we can remove the open tabs object by checking if they have something open
    ''' <summary>
    ''' Flag to indicate that the form is loaded
    ''' </summary>
    ''' <remarks></remarks>
    Friend _formloaded As Boolean = False

    ''' <summary>
    ''' Flag to indicate that the powershell process should be in STA mode
    ''' </summary>
    ''' <remarks></remarks>
    Friend isSTA As Integer = 0
    ''' <summary>
    ''' Holds the cert value for the current user
    ''' </summary>
    ''' <remarks></remarks>
    Friend certSignature As String = ""
    Public _lastSource As String = ""
    Public _previousSource As String = ""
    Public _waitSource As String = ""
    Public _stepOut As Boolean = False
    ''' <summary>
    ''' Evaluated at module initialization. GetSnippetsForConsole creates the user snippet folders
    ''' on disk if they are missing.
    ''' </summary>
    Public _snippetRoot As ActiproSoftware.SyntaxEditor.CodeSnippetFolder = FolderFactory.GetSnippetsForConsole()

    Friend _isExiting As Boolean = False
    ''' <summary>
    ''' flag to indicate that settings are loaded
    ''' </summary>
    ''' <remarks></remarks>
    Friend loaded As Boolean = False
    ''' <summary>
    ''' flag to indicate that layout is loaded
    ''' </summary>
    ''' <remarks></remarks>
    Friend layoutloaded As Boolean = False
    Friend errcmd As New Dictionary(Of String, String)
    Friend temppid As Integer = 0
    Friend isThreading As Boolean = False ' Set true when console output is expected.


    ''' <summary>
    ''' Dataset contains a tablet to store solutionset data of solutionset name and the location
    ''' </summary>
    ''' <remarks>Datatable contains csolutionset name and csolutionset path</remarks>
    Friend AutoSavepdb As DataSet = Components.CodeExpansion.Database.CreateSolutionsDatabase()

    ''' <summary>
    ''' Auto Save location of the all items within solutionsets
    ''' </summary>
    ''' <remarks>All csolutionset items </remarks>
    Friend AutoSaveDir As String = ""


    ''' <summary>
    ''' Store the PSVariable using Get-Variable under a different scope
    ''' </summary>
    ''' <remarks></remarks>
    Friend asm As System.Reflection.Assembly

    ''' <summary>
    ''' Invoke the PSVariable method requested
    ''' </summary>
    ''' <remarks></remarks>
    Friend excont As Object
    Friend getvar As System.Reflection.MethodInfo
    Friend _historyList As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) 'cache the last command list into memory
    Friend _consoleBack As Integer
    Friend _consoleFront As Integer
    Friend _consoleTable() As UInteger
    Friend _consoleColor() As Color
    Public _PSCodeSnippets As ActiproSoftware.SyntaxEditor.CodeSnippetFolder
    ''' <summary>
    ''' Place item that can be executed by quick run
    ''' </summary>
    ''' <remarks></remarks>
    Friend _CurrentRemoteRow As System.Windows.Forms.DataGridViewRow
    Friend _CurrentEntry As System.Windows.Forms.TreeNode
    Friend _CurrentSolutionSet As TreeViewSelector
    Friend _LatestOpened As String   ' Keep latest opened Solutionset
    Friend _CurrentPluginNode As DevComponents.AdvTree.Node
    Friend _CurrentPluginTask As SystemTaskItem
    Friend _CurrentPlugin As UserControlSystemExplorer
    Friend _CurrentSQLPluginNode As DevComponents.AdvTree.Node
    Friend _CurrentSQLPluginTask As SQLTaskItem
    Friend _CurrentSQLPlugin As UserControlSQLExplorer
    Friend _CurrentSystemExplorerSet As UserControlSystemExplorer ' Holds the system explorer instance for the current solutionset
    Friend _CurrentTab As DevComponents.DotNetBar.DockContainerItem  'Current Tab within Main form for Remote Echo
    Friend _CurrentTabs As DevComponents.DotNetBar.SubItemsCollection 'keep the collection of tabs to the current DockSite
    Friend _CurrentEditor As UserControlEditorBase  'reference to the current script editor to return command.value event
    Public keytoken As ActiproSoftware.SyntaxEditor.TokenBase  'First instance of parameter token
    Public keytokenoffset As Integer
    Public selectedTab As String
    Public providers() As String
    Public snapins() As String  'keep list of available PSSnapin objects
    Public modules() As String 'keep list of available PSModule objects
    Public _sccDict As Dictionary(Of String, String)

    Friend _mainapp As PSPlusApp
    ''' <summary>
    ''' These two have no As clause, so they are typed Object and hold boxed Booleans.
    ''' </summary>
    Friend _isFormInitialized = False 'Flag to control the keyboard selection in console form
    Friend _licensePanelVisible = True
    Friend logger As CLog
    Friend _profilesetting As New Dictionary(Of Integer, String)
    Public _authorizedexec As New Dictionary(Of String, Boolean)
    Public _authorizedtempexec As New Dictionary(Of String, Boolean)


    Friend isAdmin As Boolean = False
    Friend _isNested As Boolean = False
    Friend _isHiding As Boolean = False
    Friend _useUserProfile As Integer = -1
    Friend hider As New Dictionary(Of Integer, Boolean)
    Public _isStillBusy As Boolean = False ' Lock PowerShell Pane and inform user that a Block Procedure is still running
    Public _licenseRemoved As Boolean = False
    Friend _manpagesfolder As String = ""
    Friend _cachefolder As String = ""
    Public _noProfile As Boolean = False ' Used to trace whether we are loading with no profile
    Public _cmdscript As String = "" ' Build a script to load a tab to run
    Public _consolefile As String = "" ' Store the file path of the temporary sol file
    ''' <summary>
    ''' Also typed Object for lack of an As clause. Both values are read once, at module
    ''' initialization.
    ''' </summary>
    Public _appVersion = My.Application.Info.Version.ToString ' - Update Checker. - This variable holds the version number of Application. Eg. 3.2.0.804
    Public _appDesc = My.Application.Info.Description.ToString ' - Update Checker. - This variable holds the description just before version number
    Public _120DPI As Boolean = False
    Public TranscriptPath As String = "" ' Holds the temporary transcription log
    Public bExecuteStop As Boolean = True ' Check for NoExit.
    Public bExecuteWait As Boolean = False ' Checks for the -Wait parameter when script executes supplied on RC
    Public bExecuteSilentWait As Boolean = False ' Checks for the -WindowStyle hidden -Wait parameter when script executes supplied on RC
    Public currentRunningScript As String = "" ' Store the current running script with -Wait Parameter

    Public _temppathstring As String = "" ' Store the current user's Local Settings\Temp path, to remove all echo files before startup
    Public _chooseRoles As String = "" ' Get-Members with a Role filter object type.
    Public _IsSQLPSInstall As Boolean = False
    Public _lastqcAccessed As String = ""
    Public _cursorCheck As Boolean = False 'Expense mode cursor check
    Public _cursorid As Integer = -1
    Public _currentScript As String = Nothing ' current script url path used to activate in var pane
    Public PSBreakPointAction As Management.Automation.DebuggerResumeAction = Management.Automation.DebuggerResumeAction.Continue ' Store previous selected breakpoint action before executing the next breakpoint
    Public RefreshingConsoleBreakpoints As Boolean = False
    ''' <summary>
    ''' The outer key is a string and the inner key a line number. Nothing until assigned, so check
    ''' before indexing.
    ''' </summary>
    Public breakpintDictionary As Dictionary(Of String, Dictionary(Of Integer, System.Management.Automation.LineBreakpoint)) = Nothing
    Public enterDebugloop As Boolean = False
    Public consoleInput As Boolean = False
    Public _ManageCacheBuild As Boolean = False 'Flag to control the state of manage cache in the exec dlg
    Public shortcuts As New Dictionary(Of String, String)
    Public BreakpointUpdateEditor As UserControlEditorBase = Nothing
    Public functionlocation As String = ""
    Public backimage As String = ""
    ''' <summary>
    ''' determine if we can remove the open tabs object by checking if pwsh was already close
    ''' </summary>
    ''' <remarks></remarks>
    Public resetfocus As Boolean = False
    Public loadmsg1 As String = ""
    Public loadmsg2 As String = ""
    ''' <summary>
    ''' Returns a new GUID in braces, 38 characters, shaped {xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx}.
    ''' </summary>
    Function getGUID() As String
        Dim key As String = "{" & System.Guid.NewGuid().ToString & "}"
        Return key
    End Function
End Module
