' Resolves where each kind of application data lives, choosing for every folder kind between a
' folder under the executable's directory and a per-user folder under the local application data
' directory. AddPermissionCheck fills the shared permissionCheck dictionary with one resolved path
' per folder kind. It first asks storeInGlobalPath for the storage mode, which reads a registry
' override and otherwise the SaveLocation value of the default user settings file, and caches the
' answer in module fields. Folders are created on demand, and some seed content is copied from the
' application's folders into the per-user location. SaveLocalSettings writes the current user
' settings to both locations.
Imports System.Data.OleDb
Imports System.Xml
Imports System.IO

Namespace PermissionCheck

Module PermissionChecker
    ''' <summary>
    ''' Directory that contains the running executable; every application-side path below is built
    ''' from it.
    ''' </summary>
    Public public_appfolder As String = Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(System.Windows.Forms.Application.ExecutablePath)
    Private alwaysCommonFolder As Integer = -1
    Public recents As DataSet
    Public lastopened As DataSet
    ''' <summary>
    ''' Application-side data root, the Internal folder beside the executable.
    ''' </summary>
    Friend localbase As String = IO.Path.Combine(public_appfolder, "Internal")
    ''' <summary>
    ''' Per-user data root, a PowerShellPlus folder under the local application data directory.
    ''' </summary>
    Friend globalbase As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus")
    ''' <summary>
    ''' Resolved path per folder kind, filled only by AddPermissionCheck through Dictionary.Add, so
    ''' a second call for the same kind throws an ArgumentException for the duplicate key.
    ''' </summary>
    Friend permissionCheck As New Generic.Dictionary(Of FolderType, String)
    ''' <summary>
    ''' Keys for permissionCheck. In global mode AddPermissionCheck handles all sixteen values; in
    ''' local mode GetStarted has no case, so nothing is added for it.
    ''' </summary>
    Friend Enum FolderType
        Hints
        HelpFiles
        Snippets
        XML
        Profile
        Settings
        Cache
        Templates
        EditorSnippets
        ConsoleSnippets
        Internal
        TreeDefinition
        TreeSchema
        GetStarted
        SystemExplorer
        SystemExplorerLog

    End Enum

    ''' <summary>
    ''' Reads an integer registry value, where hieve 0 means the local machine hive and 1 means the
    ''' current user hive, opening the key read-only; it returns -1 when the key or the value is
    ''' missing or the value cannot be converted. Any other hieve matches no case and the function
    ''' ends with the Integer default of 0.
    ''' </summary>
    Private Function GetValue(hieve As Integer, key As String, value As String) As Integer
        Dim result As Integer = -1
        Select Case hieve
            Case 0
                ' Opening with False requests read-only access, so reading works for users without
                ' write rights on the machine hive.
                Dim rkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key, False)
                If rkey IsNot Nothing Then
                    Try
                        ' A missing value yields the -1 default; a value CInt cannot convert, such
                        ' as a non-numeric string, throws, gets logged, and leaves result at -1.
                        result = CInt(rkey.GetValue(value, -1))
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try

                    ' The key is closed whether or not the read threw, because the exception is
                    ' caught above.
                    rkey.Close()
                    Return result
                Else
                    Return -1
                End If
            ' Same read against the current user hive.
            Case 1
                Dim rkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, False)
                If rkey IsNot Nothing Then
                    Try
                        result = CInt(rkey.GetValue(value, -1))
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    rkey.Close()
                    Return result
                Else
                    Return -1
                End If


        End Select

    End Function
    ''' <summary>
    ''' Builds a DataSet holding one table named tablename whose columns are all strings named after
    ''' the lowercased field names; for example, fields "Name" and "Path" give columns "name" and
    ''' "path".
    ''' </summary>
    Public Function CreateUniversalDatabase(tablename As String, ParamArray fields As String()) As DataSet
        Dim result As New DataSet
        Dim datatable As DataTable
        Dim column As DataColumn
        Dim columnname As String
        datatable = New DataTable(tablename)
        ' A ParamArray called with no extra arguments receives an empty array, not Nothing, so
        ' this branch only runs when a caller passes Nothing explicitly; the columns are then the
        ' names of the settingprops enum.
        If fields Is Nothing Then
            Dim list As String() = [Enum].GetNames(GetType(UserSettingValues.settingprops))
            For Each columnname In list
                ' Column names are lowercased, so names that differ only in case collide and
                ' DataColumnCollection.Add rejects the duplicate.
                column = New DataColumn(columnname.ToLower, System.Type.GetType("System.String"))
                datatable.Columns.Add(column)
            Next
        Else
            For Each columnname In fields
                column = New DataColumn(columnname.ToLower, System.Type.GetType("System.String"))
                datatable.Columns.Add(column)
            Next
        End If

        result.Tables.Add(datatable)
        Return result
    End Function
    ''' <summary>
    ''' Cache for the registry override: -2 means the registry has not been read yet, -1 means it
    ''' was read and held no value, and 0 or above is the cached value.
    ''' </summary>
    Friend _overrideRegistry As Integer = -2
    ''' <summary>
    ''' Reports whether the registry forces a storage location, putting the value into setting. The
    ''' registry is read only on the first call; later calls answer from _overrideRegistry.
    ''' </summary>
    Friend Function RegistryOverrideUseCommonFolder(ByRef setting As Integer) As Boolean
        ' A cached -1 returns False without touching setting, so the caller's initial value stays.
        If _overrideRegistry > -2 Then
            If _overrideRegistry = -1 Then Return False
            setting = _overrideRegistry
            Return True
        End If
        Dim result As Integer = -1

        ' The machine-wide value takes precedence; the current user value is only consulted when
        ' the machine key gives no value.
        result = GetValue(0, "Software\RalleNix\PowerShellPlus", "alwaysUseCommonFolder")
        If result > -1 Then
            setting = result
            _overrideRegistry = result
            Return True
        End If

        ' Example: no machine value and a user value of 1 sets setting to 1, caches 1 and returns
        ' True; the next call returns True with 1 straight from the cache.
        result = GetValue(1, "Software\RalleNix\PowerShellPlus", "alwaysUseCommonFolder")
        If result > -1 Then
            setting = result
            _overrideRegistry = result
            Return True
        Else
            ' Caching -1 marks the registry as checked, so later calls return False without
            ' reading it again.
            setting = -1
            _overrideRegistry = setting
            Return False
        End If
    End Function
    ''' <summary>
    ''' Tests whether a file can be created in path by creating a randomly named file and deleting
    ''' it again. Any failure to create the file, including a missing folder, counts as no
    ''' permission.
    ''' </summary>
    Friend Function hasWritePermission(path As String)
        ' GetRandomFileName produces a name that is unlikely to collide with an existing file in
        ' the folder.
        Dim tempfile As String = System.IO.Path.Combine(path, System.IO.Path.GetRandomFileName)
        Dim filestream As StreamWriter
        Try
            filestream = File.CreateText(tempfile)
        Catch ex As Exception
            ' Returning here skips Close and Delete, since no file was created.
            Return False
        End Try
        ' The writer must be closed before the delete, or the open handle keeps the file locked.
        filestream.Close()
        File.Delete(tempfile)
        Return True

    End Function
    ''' <summary>
    ''' Cached storage mode: -1 undetermined, 0 application-side, 1 per-user. It is set only on the
    ''' file-based paths in storeInGlobalPath.
    ''' </summary>
    Friend _storeInGlobalPath As Integer = -1
    ''' <summary>
    ''' Decides the storage mode, returning 1 for the per-user folders and 0 for the
    ''' application-side folders. A registry override wins; otherwise the SaveLocation setting read
    ''' from the default user settings file decides, preferring the settings file that sits in the
    ''' folder FolderFactory reports for Settings. Along the way it loads the matching settings file
    ''' into UserSettingValues and writes the chosen mode back into SaveLocation.
    ''' </summary>
    Private Function storeInGlobalPath() As Integer
        If _storeInGlobalPath > -1 Then Return _storeInGlobalPath
        Dim gvalue As Integer = -1 'set setting to 1 for Global, 0 for Local or -1 for undetermined (testing for write access)
        ' A registry override is returned as is without filling _storeInGlobalPath; its own cache
        ' lives in _overrideRegistry. A value such as 2 is returned unchanged and, not being 1,
        ' sends AddPermissionCheck down the application-side branch.
        Select Case RegistryOverrideUseCommonFolder(gvalue)
            Case True
                Return gvalue
        End Select
        'First test Global settingfile
        Select Case _storeInGlobalPath
            Case -1
                ' The two Settings folders that the file-based decision switches between.
                Dim localpath As String = IO.Path.Combine(localbase, "Settings")
                Dim globalpath As String = IO.Path.Combine(globalbase, "Settings")
                ' The settings file in the folder FolderFactory reports is tested first; when it
                ' exists, its SaveLocation decides.
                Dim userFile As String = IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "usersetting_Default.xml")
                If IO.File.Exists(userFile) Then
                    UserSettingValues.LoadUserSettings("Default", userFile)
                    gvalue = -1
                    ' gvalue falls back to 1, the per-user mode, when the numeric setting cannot
                    ' be read; the 0 and 1 arguments go with the range of the setting.
                    If UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, gvalue, 0, 1) = False Then gvalue = 1
                    Select Case gvalue
                        ' False converts to 0 here, so this case matches a SaveLocation of 0 and
                        ' fixes application-side storage.
                        Case False
                            _storeInGlobalPath = 0
                            Return 0
                        Case 1
                            'Use Global settingfolder ' try to create dir
                            If Not Directory.Exists(globalpath) Then
                                Try
                                    ' The per-user Settings folder must exist before its settings
                                    ' file is loaded; if it cannot be created, SaveLocation is set
                                    ' to 0 and the application-side mode is cached instead.
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    'fallback to local
                                    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, 0)

                                    _storeInGlobalPath = 0
                                    Return 0
                                End Try
                            End If
                            ' Switching to per-user storage reloads the default settings from the
                            ' per-user file, so later reads see that file's values.
                            userFile = IO.Path.Combine(globalpath, "usersetting_Default.xml")
                            UserSettingValues.LoadUserSettings("Default", userFile)
                            ' SaveLocation is stamped with 1 after the reload, because the
                            ' reloaded file may carry a different value.
                            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, 1)

                            _storeInGlobalPath = 1
                            Return 1
                    End Select

                Else
                    'test existing Global settings
                    userFile = IO.Path.Combine(globalpath, "usersetting_Default.xml")
                    ' With no settings file in the folder FolderFactory reports, the per-user file
                    ' is loaded and its SaveLocation decides.
                    UserSettingValues.LoadUserSettings("Default", userFile)
                    gvalue = -1
                    ' Same fallback as above: an unreadable value counts as per-user storage.
                    If UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, gvalue, 0, 1) = False Then gvalue = 1
                    Select Case gvalue
                        Case 0

                            ' Choosing application-side storage requires the local Settings
                            ' folder; if it cannot be created, the per-user mode is cached and
                            ' written to SaveLocation.
                            If Not Directory.Exists(localpath) Then
                                Try
                                    Directory.CreateDirectory(localpath)
                                Catch ex As Exception
                                    'fallback to Global
                                    _storeInGlobalPath = 1
                                    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, 1)
                                    Return 1
                                End Try
                            End If
                            ' The application-side file is then loaded and stamped with
                            ' SaveLocation 0 before the mode is cached.
                            userFile = IO.Path.Combine(localpath, "usersetting_Default.xml")
                            UserSettingValues.LoadUserSettings("Default", userFile)
                            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.SaveLocation, 0)
                            _storeInGlobalPath = 0
                            Return 0
                        ' Per-user mode needs no reload here, because the per-user file was
                        ' already loaded above.
                        Case 1
                            _storeInGlobalPath = 1
                            Return 1
                        ' Any other value reaches no Return, so the function ends with the Integer
                        ' default of 0 and caches nothing; the next call repeats the file checks.
                        Case Else
                            'New PowerShellPlus

                    End Select
                End If
            Case 0
                Return 0
            Case 1
                Return -1
        End Select

    End Function
    ''' <summary>
    ''' Resolves the path for one folder kind and adds it to permissionCheck. In per-user mode most
    ''' kinds map to a folder under globalbase, created if needed, and several are seeded by copying
    ''' the application-side folder when the per-user one is missing. In application-side mode each
    ''' kind chooses between localbase and globalbase from which folders exist or can be created,
    ''' some also testing write access. Calling it twice for the same kind throws from
    ''' Dictionary.Add.
    ''' </summary>
    Friend Sub AddPermissionCheck(folder As FolderType)
        Dim localpath As String = ""
        Dim globalpath As String = ""
        ' storeInGlobalPath runs on every call but answers from its caches after the first
        ' determination.
        If storeInGlobalPath() = 1 Then

            'Do we always store in comon data?
            Select Case folder
                Case FolderType.HelpFiles
                    globalpath = IO.Path.Combine(globalbase, "Help")
                    ' FolderExists already creates a missing folder, so the CreateDirectory below
                    ' only runs when that creation failed; its error is then logged and the path
                    ' is registered anyway.
                    If Not FolderExists(globalpath) Then
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    ' The per-user path is registered even when the folder could not be created,
                    ' so callers may receive a path that does not exist.
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.TreeDefinition
                    globalpath = IO.Path.Combine(globalbase, "SolutionSets")
                    ' localpath is assigned for this kind but not used in the per-user branch.
                    localpath = IO.Path.Combine(localbase, "SolutionSets")
                    If Not FolderExists(globalpath) Then
                        ' check if in localbase
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.SystemExplorer
                    globalpath = IO.Path.Combine(globalbase, "SystemExplorer")
                    localpath = IO.Path.Combine(localbase, "SystemExplorer")
                    If Not FolderExists(globalpath) Then
                        ' check if in localbase
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try

                    End If
                    permissionCheck.Add(folder, globalpath)
                    ' The Internal subfolder is created inside the SystemExplorer folder; a
                    ' failure is logged and the parent path stays registered.
                    If Not FolderExists(globalpath & "\Internal") Then
                        Try
                            Directory.CreateDirectory(globalpath & "\Internal")
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                Case FolderType.SystemExplorerLog
                    ' The log folder is nested under SystemExplorer, and FolderExists creates the
                    ' intermediate folders as well, since Directory.CreateDirectory creates every
                    ' missing level.
                    globalpath = IO.Path.Combine(globalbase, "SystemExplorer\Log")
                    If Not FolderExists(globalpath) Then
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)
                    Exit Sub


                ' TreeSchema maps to the application-side SolutionSets folder in both modes,
                ' without checking existence or access.
                Case FolderType.TreeSchema ' should be in MyDocs or a local folder
                    localpath = IO.Path.Combine(localbase, "SolutionSets")
                    permissionCheck.Add(folder, localpath)
                Case FolderType.Cache ' should be in localappdata folder

                    globalpath = IO.Path.Combine(globalbase, "Cache")
                    If Not FolderExists(globalpath) Then
                        ' check if in localbase
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)

                Case FolderType.Hints ' Collect from localbase_hints and globalbase_hints and copy to globalbase
                    globalpath = IO.Path.Combine(globalbase, "Hints")
                    localpath = IO.Path.Combine(localbase, "Hints")

                    If Not FolderExists(globalpath) Then
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    ' Every file from the application-side Hints folder whose name is not yet in
                    ' the per-user folder is copied; files already present there are kept, so user
                    ' edits survive.
                    Dim localdir As New DirectoryInfo(localpath)
                    Dim localfile As FileInfo
                    Dim globalfile As String
                    For Each localfile In localdir.GetFiles
                        globalfile = IO.Path.Combine(globalpath, localfile.Name)
                        If Not IO.File.Exists(globalfile) Then localfile.CopyTo(globalfile)
                    Next
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.Profile ' Collect from public_app or user and copy to globalbase
                    globalpath = IO.Path.Combine(globalbase, "Profile")
                    localpath = IO.Path.Combine(public_appfolder, "Profile")
                    ' The application's Profile folder is copied in full only when the per-user
                    ' Profile folder does not exist yet; a failed copy is logged.
                    If Not IO.Directory.Exists(globalpath) Then
                        Try
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    ' Always return the public location if Tabexpansion.ps1is still there..maintain compatibility
                    If IO.File.Exists(localpath & "\tabexpansion.ps1") Then
                        ' While tabexpansion.ps1 is present in the application's Profile folder,
                        ' that folder stays registered even in per-user mode.
                        permissionCheck.Add(folder, localpath)
                    Else
                        permissionCheck.Add(folder, globalpath)
                    End If
                Case FolderType.Settings ' Use localbase_settings second to last or globalbase_settings or documents/powershellplus/settings
                    globalpath = IO.Path.Combine(globalbase, "Settings")
                    If Not FolderExists(globalpath) Then
                        ' check if in localbase
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)

                Case FolderType.Internal 'Let it be globalbase for everybody
                    ' Internal maps to the per-user root itself rather than to a subfolder.
                    globalpath = globalbase
                    If Not FolderExists(globalpath) Then
                        ' check if in localbase
                        Try
                            Directory.CreateDirectory(globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)

                Case FolderType.GetStarted
                    ' Must be globalbase: getting started is not user generated content
                    ' Yes common folder...end of story
                    globalpath = Path.Combine(globalbase, "GetStarted")
                    ' Seed folders such as GetStarted, Templates, Snippets, its two subfolders and
                    ' XML are copied from localbase only when the per-user folder is missing;
                    ' CopyDirectory creates the target, and an existing target is never refreshed.
                    If Not Directory.Exists(globalpath) Then

                        Try
                            localpath = Path.Combine(localbase, "GetStarted")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If

                    permissionCheck.Add(folder, globalpath)
                Case FolderType.Templates ' copy localbase\templates to globalbase templatespath
                    globalpath = IO.Path.Combine(globalbase, "Templates")
                    If Not Directory.Exists(globalpath) Then
                        Try
                            localpath = Path.Combine(localbase, "Templates")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If

                    permissionCheck.Add(folder, globalpath)
                Case FolderType.Snippets
                    globalpath = IO.Path.Combine(globalbase, "Snippets")
                    If Not Directory.Exists(globalpath) Then
                        Try
                            localpath = Path.Combine(localbase, "Snippets")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.EditorSnippets
                    ' EditorSnippets and ConsoleSnippets live inside the Snippets folder, so an
                    ' earlier Snippets copy may already have created them and then no copy happens
                    ' here.
                    globalpath = Path.Combine(Path.Combine(globalbase, "Snippets"), "EditorSnippets")
                    If Not Directory.Exists(globalpath) Then
                        Try
                            localpath = Path.Combine(Path.Combine(localbase, "Snippets"), "EditorSnippets")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.ConsoleSnippets
                    globalpath = Path.Combine(Path.Combine(globalbase, "Snippets"), "ConsoleSnippets")
                    If Not Directory.Exists(globalpath) Then
                        Try
                            localpath = Path.Combine(Path.Combine(localbase, "Snippets"), "ConsoleSnippets")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)
                Case FolderType.XML
                    globalpath = Path.Combine(globalbase, "XML")

                    If Not Directory.Exists(globalpath) Then
                        Try
                            localpath = Path.Combine(localbase, "XML")
                            My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
                    permissionCheck.Add(folder, globalpath)

            End Select
        Else
            ' In application-side mode each kind usually follows the same three-way rule. A
            ' per-user folder that exists next to a missing application-side folder wins.
            ' Otherwise FolderExists tries to create the application-side folder, and if that
            ' fails the per-user folder is created and used. If it succeeds, the application-side
            ' folder is used, for some kinds only after a write test.
            Select Case folder
                Case FolderType.HelpFiles
                    localpath = IO.Path.Combine(localbase, "HelpFiles")
                    globalpath = IO.Path.Combine(globalbase, "HelpFiles")
                    ' And evaluates both Directory.Exists calls; neither has side effects, so the
                    ' result is the same as with AndAlso.
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then 'Always store in global path...documents may not be installed
                        ' Example: neither folder exists and the application directory is
                        ' writable; FolderExists creates localbase\HelpFiles and the Else branch
                        ' registers it. Only when that creation fails is the per-user folder
                        ' created and used.
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        ' Reached when the application-side folder already existed or was just
                        ' created by FolderExists.
                        permissionCheck.Add(folder, localpath)
                    End If
                Case FolderType.TreeDefinition
                    globalpath = IO.Path.Combine(globalbase, "SolutionSets")
                    localpath = IO.Path.Combine(localbase, "SolutionSets")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else

                        ' A folder can exist yet refuse new files, so a write test decides whether
                        ' the application-side folder is kept or the per-user one is used instead.
                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                        End If
                    End If
                Case FolderType.SystemExplorer
                    globalpath = IO.Path.Combine(globalbase, "SystemExplorer")
                    localpath = IO.Path.Combine(localbase, "SystemExplorer")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                        ' As in per-user mode, the Internal subfolder is made under the chosen
                        ' per-user SystemExplorer folder; when the application-side folder is
                        ' chosen, no Internal subfolder is created here.
                        If Not FolderExists(globalpath & "\Internal") Then
                            Try
                                Directory.CreateDirectory(globalpath & "\Internal")
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                    Else

                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                            If Not FolderExists(globalpath & "\Internal") Then
                                Try
                                    Directory.CreateDirectory(globalpath & "\Internal")
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If

                        End If
                    End If
                Case FolderType.SystemExplorerLog
                    globalpath = IO.Path.Combine(globalbase, "SystemExplorer\log")
                    ' The log folder is nested under SystemExplorer in both roots, and the write
                    ' test below checks only the log folder itself.
                    localpath = IO.Path.Combine(localbase, "SystemExplorer\log")

                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else

                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                        End If
                    End If

                Case FolderType.TreeSchema ' should be in MyDocs or a local folder
                    ' Same fixed mapping as in per-user mode: the application-side SolutionSets
                    ' folder, shared with TreeDefinition's application-side path.
                    localpath = IO.Path.Combine(localbase, "SolutionSets")
                    permissionCheck.Add(folder, localpath)
                Case FolderType.Cache ' should be in localappdata folder
                    localpath = IO.Path.Combine(localbase, "Cache")
                    globalpath = IO.Path.Combine(globalbase, "Cache")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else

                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                        End If
                    End If

                Case FolderType.Hints ' Collect from localbase_hints and globalbase_hints and copy to globalbase
                    localpath = IO.Path.Combine(localbase, "Hints")
                    globalpath = IO.Path.Combine(globalbase, "Hints")

                    ' Unlike the kinds with a write test, Hints, Templates, Snippets,
                    ' EditorSnippets, ConsoleSnippets and XML keep the application-side folder
                    ' once it exists or could be created, with no write test.
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        permissionCheck.Add(folder, localpath)
                    End If


                Case FolderType.Templates ' copy localbase\templates to globalbase templatespath
                    localpath = IO.Path.Combine(localbase, "Templates")
                    globalpath = IO.Path.Combine(globalbase, "Templates")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)
                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                ' For Templates the per-user folder is filled by copying from the
                                ' application side, but this runs only after FolderExists could
                                ' neither find nor create either folder; a failed copy is logged
                                ' and the per-user path is still registered.
                                My.Computer.FileSystem.CopyDirectory(localpath, globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)

                    Else
                        permissionCheck.Add(folder, localpath)

                    End If
                Case FolderType.Snippets
                    localpath = IO.Path.Combine(localbase, "Snippets")
                    globalpath = IO.Path.Combine(globalbase, "Snippets")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        permissionCheck.Add(folder, localpath)
                    End If
                Case FolderType.EditorSnippets
                    localpath = IO.Path.Combine(Path.Combine(localbase, "Snippets"), "EditorSnippets")
                    globalpath = IO.Path.Combine(Path.Combine(globalbase, "Snippets"), "EditorSnippets")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        permissionCheck.Add(folder, localpath)
                    End If
                Case FolderType.ConsoleSnippets
                    localpath = IO.Path.Combine(Path.Combine(localbase, "Snippets"), "ConsoleSnippets")
                    globalpath = IO.Path.Combine(Path.Combine(globalbase, "Snippets"), "ConsoleSnippets")

                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)

                    Else
                        permissionCheck.Add(folder, localpath)
                    End If
                Case FolderType.XML ' Collect to local for user update
                    localpath = IO.Path.Combine(localbase, "XML")
                    globalpath = IO.Path.Combine(globalbase, "XML")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                        Try
                            ' When the application-side XML folder cannot be used, its files are
                            ' copied into the per-user folder without overwriting existing ones;
                            ' any failure, including a missing source folder, is logged and the
                            ' per-user path stays registered.
                            For Each filename As String In Directory.GetFiles(localpath)
                                Dim globalfile As String = Path.Combine(globalpath, Path.GetFileName(filename))
                                If Not File.Exists(globalfile) Then
                                    File.Copy(filename, globalfile, False)
                                End If
                            Next
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try

                    Else
                        permissionCheck.Add(folder, localpath)
                    End If
                Case FolderType.Profile
                    ' Profile compares the application's own Profile folder, not a folder under
                    ' localbase, with the per-user Profile folder.
                    localpath = IO.Path.Combine(public_appfolder, "Profile")
                    globalpath = IO.Path.Combine(globalbase, "Profile")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)

                    Else


                        ' A failed write test switches to the per-user folder and copies over
                        ' every file it lacks, so the profile scripts remain available there.
                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    ' A failure to create the per-user Profile folder is swallowed
                                    ' without logging; the file copy below then fails and that
                                    ' error is logged.
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception

                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                            Try
                                For Each filename As String In Directory.GetFiles(localpath)
                                    Dim globalfile As String = Path.Combine(globalpath, Path.GetFileName(filename))
                                    If Not File.Exists(globalfile) Then
                                        File.Copy(filename, globalfile, False)
                                    End If
                                Next

                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                    End If
                Case FolderType.Settings ' Use localbase_settings second to last or globalbase_settings or documents/powershellplus/settings
                    ' 1 global settings 0 if local settings -1 not valid (testing) is in registry?
                    localpath = IO.Path.Combine(localbase, "Settings")
                    globalpath = IO.Path.Combine(globalbase, "Settings")
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                        End If
                    End If
                Case FolderType.Internal
                    ' Internal compares the two roots themselves; the write test on localbase
                    ' decides whether the application-side root stays in use.
                    localpath = localbase
                    globalpath = globalbase
                    If Directory.Exists(globalpath) And Not Directory.Exists(localpath) Then
                        permissionCheck.Add(folder, globalpath)

                    ElseIf Not FolderExists(localpath) Then ' check if in localbase
                        If Not FolderExists(globalpath) Then
                            Try
                                Directory.CreateDirectory(globalpath)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                        permissionCheck.Add(folder, globalpath)
                    Else
                        If hasWritePermission(localpath) Then
                            permissionCheck.Add(folder, localpath)
                        Else
                            If Not FolderExists(globalpath) Then
                                Try
                                    Directory.CreateDirectory(globalpath)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If
                            permissionCheck.Add(folder, globalpath)
                        End If
                    End If




            End Select

        End If
    End Sub
    ''' <summary>
    ''' Saves the current user settings twice, to the application-side and to the per-user default
    ''' settings file, so whichever location the next start picks finds current values.
    ''' </summary>
    Friend Sub SaveLocalSettings()
        Dim localinternal As String = IO.Path.Combine(public_appfolder, "Internal")
        ' localinternal is built the same way as localbase, so this is the application-side
        ' Settings folder.
        Dim localsettings As String = IO.Path.Combine(localinternal, "Settings")
        Dim usersetting As String = IO.Path.Combine(localsettings, "usersetting_Default.xml")
        Try


            ' Each save has its own handler, so a failure on the application side, such as a
            ' missing folder or no write access, is logged and does not stop the per-user save.
            UserSettingValues._SaveUserSettingsPath(usersetting)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

        'write global copy
        Dim baseInternal As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus")
        ' baseInternal is built the same way as globalbase, so this is the per-user Settings
        ' folder.
        Dim baseSettings As String = IO.Path.Combine(baseInternal, "Settings")
        usersetting = IO.Path.Combine(baseSettings, "usersetting_Default.xml")

        Try

            ' A failure here is logged as well; SaveLocalSettings never throws to its caller from
            ' either save.
            UserSettingValues._SaveUserSettingsPath(usersetting)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the folder exists or could be created, creating it as a side effect, so
    ''' callers use it both to test for a folder and to make one. It returns False only when
    ''' creation throws.
    ''' </summary>
    Friend Function FolderExists(ByVal path As String) As Boolean
        If Directory.Exists(path) Then Return True
        Try

            ' Directory.CreateDirectory also creates any missing parent folders, so one call can
            ' build a nested path such as SystemExplorer\Log.
            Directory.CreateDirectory(path)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Module

End Namespace
