''' <summary>
''' Resolves the directories the application reads and writes (snippets, completion caches,
''' manpages, settings, backups, help, logs) and assembles snippet folder trees from them.
''' FolderFactory.GetFolder maps each FolderType to a path under either the executable's directory
''' or a per-user folder in local application data. For the cache, manpage, backup and settings
''' kinds it prefers the executable directory when a probe file can be written there, falls back to
''' the per-user folder otherwise, and remembers the choice in a shared dictionary. The snippet
''' builders call GetFolder several times and merge the resulting folders under one root. cGetFolder
''' separately returns PermissionChecker's stored entry for a folder, registering the folder on its
''' first request.
''' </summary>
Class cGetFolder

    ''' <summary>
    ''' No return type is declared, so the result is Object. Repeated calls for the same folder
    ''' reuse the stored entry instead of registering again.
    ''' </summary>
    Friend Shared Function GetAppFolder(ByVal folder As PermissionCheck.PermissionChecker.FolderType)

        ' The dictionary lookup on the return line needs the key to be present, so registration
        ' must happen first.
        If Not PermissionCheck.PermissionChecker.permissionCheck.ContainsKey(folder) Then
            PermissionCheck.PermissionChecker.AddPermissionCheck(folder)
        End If
        Return PermissionCheck.PermissionChecker.permissionCheck(folder)

    End Function

End Class

Class FolderFactory
    ''' <summary>
    ''' Every FolderType member has a Case, so the final Return is reached only for kinds already in
    ''' _cache (or a value outside the enum). Kinds whose Case returns without writing _cache are
    ''' recomputed, and where applicable created, on every call.
    ''' </summary>
    Friend Shared Function GetFolder(ByVal Kind As FolderType) As String
        Dim destination As String = ""
        Dim exe As String = ""
        ' Only the CodeCompletion, Backup, Settings and Manpages branches ever write to _cache.
        If Not _cache.ContainsKey(Kind) Then


            Select Case Kind
                Case FolderType.AppData
                    Return FolderFactory._profilebase
                Case FolderType.InternalApp
                    Return System.IO.Path.Combine(FolderFactory._mobilebase, "Internal")

                Case FolderType.SnippetSystem
                    Return System.IO.Path.Combine(FolderFactory._mobilebase, "Internal\Snippets")
                Case FolderType.SnippetUser
                    ' The user snippet folder is created on demand. A creation failure is only
                    ' logged and the path is still returned, so a caller can receive a directory
                    ' that does not exist.
                    destination = System.IO.Path.Combine(FolderFactory._profilebase, "Snippets")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination
                Case FolderType.SnippetCommonAll
                    ' The three "All" snippet kinds resolve to the same subpaths under
                    ' _profilebase as their "User" counterparts but are never created here.
                    Return System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\CommonSnippets")
                Case FolderType.SnippetEditorAll
                    Return System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\EditorSnippets")
                Case FolderType.SnippetConsoleAll
                    Return System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\ConsoleSnippets")

                Case FolderType.SnippetCommonUser
                    destination = System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\CommonSnippets")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination
                Case FolderType.SnippetEditorUser
                    destination = System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\EditorSnippets")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination
                Case FolderType.SnippetConsoleUser
                    destination = System.IO.Path.Combine(FolderFactory._profilebase, "Snippets\ConsoleSnippets")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination
                Case FolderType.Help
                    Return System.IO.Path.Combine(FolderFactory._mobilebase, "Internal\HelpFiles")
                Case FolderType.CodeCompletion

                    ' Uses the PowerShell major version at call time. For example, with PSVersion
                    ' 2.0 this yields Cache\x86\PS2, first under the executable directory and
                    ' otherwise under the per-user base. Once cached, later calls keep that path
                    ' even if PSVersion changes.
                    exe = "Cache\x86\PS" & PSVersion.Major.ToString.Trim
                    destination = System.IO.Path.Combine(FolderFactory._mobilebase, exe)
                    ' AndAlso skips the write probe when the directory is missing. A directory
                    ' that exists but rejects the probe file also falls through to the per-user
                    ' location.
                    If System.IO.Directory.Exists(destination) AndAlso CheckPermission(destination) Then
                        _cache(Kind) = destination
                        Return destination
                    Else
                        ' In the fallback the path is cached only when the directory is newly
                        ' created here. If it already existed, the next call repeats the probe of
                        ' the executable directory.
                        destination = System.IO.Path.Combine(FolderFactory._profilebase, exe)
                        If Not System.IO.Directory.Exists(destination) Then
                            ' Unlike the snippet cases, CreateDirectory here has no Try, so a
                            ' failure propagates to the caller.
                            System.IO.Directory.CreateDirectory(destination)
                            _cache(Kind) = destination
                        End If
                        Return destination
                    End If
                Case FolderType.Backup
                    exe = "Backup"
                    destination = System.IO.Path.Combine(FolderFactory._mobilebase, exe)
                    If System.IO.Directory.Exists(destination) AndAlso CheckPermission(destination) Then
                        _cache(Kind) = destination
                        Return destination
                    Else
                        destination = System.IO.Path.Combine(FolderFactory._profilebase, exe)
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)
                            _cache(Kind) = destination
                        End If
                        Return destination
                    End If
                Case FolderType.Settings
                    exe = "Settings"
                    ' Same probe-then-fallback pattern as Backup and CodeCompletion, without a
                    ' version segment.
                    destination = System.IO.Path.Combine(FolderFactory._mobilebase, exe)
                    If System.IO.Directory.Exists(destination) AndAlso CheckPermission(destination) Then
                        _cache(Kind) = destination
                        Return destination
                    Else
                        destination = System.IO.Path.Combine(FolderFactory._profilebase, exe)
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)
                            _cache(Kind) = destination
                        End If
                        Return destination
                    End If
                Case FolderType.Manpages
                    ' Manpages are versioned like the completion cache, e.g. Manpages\x86\PS2 for
                    ' PowerShell 2.
                    exe = "Manpages\x86\PS" & PSVersion.Major.ToString.Trim
                    destination = System.IO.Path.Combine(FolderFactory._mobilebase, exe)
                    If System.IO.Directory.Exists(destination) AndAlso CheckPermission(destination) Then
                        _cache(Kind) = destination
                        Return destination
                    Else
                        destination = System.IO.Path.Combine(FolderFactory._profilebase, exe)
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)
                            _cache(Kind) = destination
                        End If
                        Return destination
                    End If
                Case FolderType.GetStarted
                    Return System.IO.Path.Combine(FolderFactory._mobilebase, "Internal\GetStarted")
                Case FolderType.Logs
                    ' The log folder path is returned without being created.
                    Return System.IO.Path.Combine(FolderFactory._profilebase, "Logs")

                Case FolderType.SystemExplorerSystem
                    ' This is the only Internal subfolder under the executable directory that
                    ' GetFolder creates. The others (Help, GetStarted, Snippets) are returned
                    ' as-is.
                    destination = System.IO.Path.Combine(FolderFactory._mobilebase, "Internal\SystemExplorer")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination
                Case FolderType.SystemExplorerUser
                    destination = System.IO.Path.Combine(FolderFactory._profilebase, "SystemExplorer")
                    Try
                        If Not System.IO.Directory.Exists(destination) Then
                            System.IO.Directory.CreateDirectory(destination)

                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    Return destination


            End Select
        End If
        Return _cache(Kind)

    End Function
    Friend Shared Function GetSnippetsAll() As ActiproSoftware.SyntaxEditor.CodeSnippetFolder
        ' Builds a tree from the single user snippet folder, with no merging.
        Dim csSnippetRoot As New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetUser))

        Return csSnippetRoot
    End Function
    Friend Shared Function GetSnippetsForEditor() As ActiproSoftware.SyntaxEditor.CodeSnippetFolder
        ' The root comes from the user editor folder. Common-user, editor-all and common-all
        ' folders are merged into it in that order. GetFolder creates the user folders here but
        ' not the "All" ones.
        Dim csSnippetRoot As New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetEditorUser))
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetCommonUser)), False)
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetEditorAll)), False)
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetCommonAll)), False)
        Return csSnippetRoot
    End Function

    ''' <summary>
    ''' Mirrors GetSnippetsForEditor with the console folders. GlobalVars._snippetRoot is
    ''' initialized from this method, so the console snippet folders are resolved and created when
    ''' that module initializes.
    ''' </summary>
    Friend Shared Function GetSnippetsForConsole() As ActiproSoftware.SyntaxEditor.CodeSnippetFolder
        Dim csSnippetRoot As New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetConsoleUser))
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetCommonUser)), False)
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetConsoleAll)), False)
        csSnippetRoot.Merge(New ActiproSoftware.SyntaxEditor.CodeSnippetFolder("Root", FolderFactory.GetFolder(FolderType.SnippetCommonAll)), False)
        Return csSnippetRoot
    End Function

    ''' <summary>
    ''' Probes writability by creating a randomly named text file in the directory and then deleting
    ''' it. It returns False only when the file cannot be created. A failed delete is logged and
    ''' still returns True, leaving the probe file behind.
    ''' </summary>
    Private Shared Function CheckPermission(ByVal path As String) As Boolean
        Dim outputpath As String = System.IO.Path.Combine(path, System.IO.Path.GetRandomFileName())
        Dim fileStream As IO.StreamWriter
        Try
            fileStream = System.IO.File.CreateText(outputpath)

        Catch ex As Exception
            Return False
        End Try
        'this is to close the streamwriter attached to the text
        fileStream.Close()
        ' The writer was closed just above so its open handle does not block this delete.
        Try
            If IO.File.Exists(outputpath) Then
                IO.File.Delete(outputpath)
            End If


        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Used as the key of _cache and as the selector in GetFolder. Members take implicit values 0
    ''' to 18 in declaration order.
    ''' </summary>
    Friend Enum FolderType
        CodeCompletion
        Manpages
        Settings
        Backup
        Help
        SnippetEditorAll
        SnippetEditorUser
        SnippetConsoleAll
        SnippetConsoleUser
        SnippetCommonAll
        SnippetCommonUser
        InternalApp
        AppData
        SnippetSystem
        SnippetUser
        GetStarted
        Logs
        SystemExplorerSystem
        SystemExplorerUser
    End Enum

    ''' <summary>
    ''' Holds only the write-probed kinds, keyed by FolderType, for the life of the process.
    ''' </summary>
    Private Shared _cache As New Dictionary(Of FolderType, String)
    ''' <summary>
    ''' The folder containing the running executable. Internal, and potentially Cache, Manpages,
    ''' Backup and Settings, resolve beneath it.
    ''' </summary>
    Private Shared _mobilebase As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
    ''' <summary>
    ''' Per-user base in the local application data folder, used for user snippets, logs and as the
    ''' fallback for the probed kinds.
    ''' </summary>
    Private Shared _profilebase As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus")
End Class
