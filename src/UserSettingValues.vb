' Keeps the user's settings as one row of an in-memory DataSet and persists that row as an XML
' file. LoadUserSettings builds a table with one string column per settingprops member, named in
' lowercase. It then reads the XML file into that table, or adds an empty row and fills it through
' InsertDefaultValues when the file is absent. The typed Get and Set methods find a column by
' lowercasing the enum name and work only on row 0. The getters supply fallback values for columns
' that are DBNull. The save methods write the whole DataSet back out, so LoadUserSettings must run
' before any save.
Imports DevComponents.Editors.DateTimeAdv
Imports System.IO
Imports System.Reflection

Friend Module UserSettingValues
    'READ :  Because the values are read from the database in the lowercase value of the settings property
    'the values must be maintained in that order a the settingprops enum , additionalling to add new values
    'go to the end of the enum , this maintains the database structure and ordering
    ' you must also add the value and its reset to the InsertDefaultValues Method to add a new entry
    '  ensure that if the database is emtpy all values are inserted with a default and the db is populated with values
    '
    'MAITENANCE NOTE : Make sure that the set methods correctly assign the field names
    Private _db As DataSet = Nothing
    ''' <summary>
    ''' Rows of the "usersettings" table; every getter and setter reads or writes only Item(0). It
    ''' stays Nothing until LoadUserSettings succeeds, and each getter returns its empty default
    ''' while it is Nothing.
    ''' </summary>
    Friend _settings As DataRowCollection
    ''' <summary>
    ''' Each member's lowercase name is the column name in the table and the element name in the
    ''' saved XML. Renaming a member therefore changes which stored value it reads.
    ''' </summary>
    <DoNotObfuscate()> Friend Enum settingprops
        UploadUserName = 0
        ''' <summary>
        ''' Members after this one take implicit values counting up from 1 (OpenHelpAutomatically is
        ''' 2, and so on); only the names are used as keys below, not these numbers.
        ''' </summary>
        UploadKey = 1
        OpenHelpAutomatically
        ShowPropCategories
        AutoSaveDocuments
        AutoSaveInterval
        AutoStepDelay
        AutoStepDisabled
        DoNotFilterIdenticalHistory
        FilterErrorCommands
        PreviewFontFace
        PreviewFontSize
        RibbonMinimized
        AutoSwitchConsole
        DoNotShowFontPreview
        DontAutoCaseCorrect
        UseVariableWidthFonts
        EditorPSLineNumbering
        EditorPSShowWhitespace
        EditorPSShowLineEndings
        EditorPSWordWrap
        AutoConvertTabs
        TabSize
        EditorFontFace
        EditorFontSize
        SnippetAuthor
        QuickEditEnabled
        AlternateMenuEnabled
        AllowCtrlCForClip
        CertHash
        CertOnSave
        AutoBufferAutoExpand
        AutoBufferAutoShrink
        AutoSizeHorizontal
        AutomaticIntellisense
        AutoCorrectSyntaxErrors
        ConvertFilenameLowercase
        DirectEditorEnabled
        DirectEditorHeight
        DiscardMode
        EnableAutoIntellisense
        EnableFormMove
        EnableShiftOverride
        IntellisenseMode
        LoadSettings
        Maximized
        MiniModeOpacity
        SaveDock
        SaveFont
        SaveWindowPosition
        SaveHistory
        SaveAlias
        SaveLocation
        SaveSettings
        ScriptDebuggerEnabled
        ScriptDotSource
        ShowDebugMsgExternal
        ShowDebugMsgInternal
        ShowWizard
        SkipProfile1
        SkipProfile2
        SkipProfile3
        SkipProfile4
        SkipProfile5
        UIStyle
        FormWidth
        FormHeight
        FormTop
        FormLeft
        WizardRun
        RunWizardAlways
        QCSExecuteOnEnter
        QCSExecuteOnDoubleClick
        MiniModeOnOFF
        SnapinList
        DoNotAskExecutionPolicy
        ModuleList
        IsProxyServer
        ProxyServer
        ProxyPort
        ShowExecuteWarning
        PSPVersion
        DoNotAskDownloadScript
        TOCToggle
        PersistedSnapins
        PersistedModules
        SyntaxCheckOnOff
        RemoteRunSilent
        RemoteLastRunIndex
        EmailSetting
        DoNotAskSetupRemoting
        DefaultNetworkShare
        UseTimestampServer
        TimestampServer
        UseOutGridView
        EchoRemoteExecute
        ProxyUser
        ProxyPassword
        MainQATSetting
        UIColorA
        UIColorR
        UIColorG
        UIColorB
        EditorPSShowWhitetabs
        RibbonControlPSPExpanded
        UseTemplates
        EditorFontStyle
        WriteDebug
        WriteDebugAll
        WriteDebugMode
        ErrorListAutoHide
        SCCPlugin64
        SCCPlugin
        AutomaticLoading
        MConsoleState
        Encoding
        OpenLastOpened
        UserScenarios  'field not used : can be deleted (v4.0 does not save any info in this field (5.0)
        CheckForCacheData
        LastQCOpened
        DoBuildCache
        GetLastAccessed
        tempdotsource
        EditorSpaces
    End Enum
    ''' <summary>
    ''' Returns False when settings are not loaded; otherwise row 0 must exist, because there is no
    ''' Try here and a missing row or column raises to the caller.
    ''' </summary>
    Friend Function GetUserSettingBoolean([field] As settingprops) As Boolean
        Dim val As Boolean
        If _settings Is Nothing Then Return val
        ' The enum name is lowercased to match the column names made in CreateDB, e.g.
        ' AutoSaveDocuments becomes "autosavedocuments".
        Dim setting As String = [Enum].GetName(GetType(settingprops), [field]).ToLower
        Dim dr As DataRow = _settings.Item(0)
        ' A DBNull cell means the value was never written, e.g. a column added to the enum after
        ' the XML file was saved; the Select below supplies the default in that case.
        If dr(setting) Is DBNull.Value Then
            'set unset value to defaults 
            Select Case setting
                Case "qcsexecuteondoubleclick"
                    Return True
                Case "qcsexecuteonenter"
                    Return True
                Case "autosavedocuments"
                    Return True
                Case "alternatemenuenabled"
                    Return True
                Case "allowctrlcforclip"
                    Return True
                Case "allowelevationwarninghide"
                    Return True
                Case "autobufferautoexpand"
                    Return True
                Case "autosizehorizontal"
                    Return True
                Case "automaticintellisense"
                    Return True
                Case "enableformmove"
                    Return True
                Case "enableshiftoverride"
                    Return True
                Case "loadsettings"
                    Return True
                Case "noquickeditonnative"
                    Return True
                Case "savedock"
                    Return True
                Case "savefont"
                    Return True
                Case "savewindowposition"
                    Return True
                Case "savehistory"
                    Return True
                Case "savealias"
                    Return True
                Case "savesettings"
                    Return True
                Case "scriptdotsource"
                    Return True
                Case "showfilefoldericons"
                    Return True
                Case "showelevationwarning"
                    Return True
                Case "showwizard"
                    Return True
                Case "wizardrun"
                    Return True
                Case "syntaxcheckonoff"
                    Return True
                Case "ribboncontrolpspexpanded"
                    Return True
                Case "autoconverttabs"
                    Return False
                Case "usetemplates"
                    Return True
                Case "checkforpspupgrade"
                    Return True
                Case "editorpslinenumbering"
                    Return True
                Case "checkforcachedata"
                    Return False
                Case "dobuildcache"
                    Return True
                ' Any Boolean setting not listed above defaults to False when unset.
                Case Else
                    Return False
            End Select
        Else
            ' Columns are String typed, so a stored True comes back as the text "True" and CBool
            ' turns it back into a Boolean; non-Boolean text here raises an InvalidCastException.
            Return CBool(dr(setting))
        End If
    End Function
    ''' <summary>
    ''' Returns "" when settings are not loaded, when the cell is DBNull (except mainqatsetting), or
    ''' when an error is caught and logged.
    ''' </summary>
    Friend Function GetUserSettingString([field] As settingprops) As String
        Dim val = ""
        Try
            If _settings Is Nothing Then Return val
            Dim setting As String = [Enum].GetName(GetType(settingprops), [field]).ToLower
            Dim dr As DataRow = _settings.Item(0)
            If dr(setting) Is DBNull.Value Then
                'set unset value to defaults 
                val = ""
                ' Only mainqatsetting has a non-empty default when unset; it matches the value
                ' InsertDefaultValues writes for a new file.
                Select Case setting
                    Case "mainqatsetting"
                        'a string list of items the first number if we wish to autoopen the bar after SP1 2nd . and then the items
                        val = "0,ButtonItemNew,ButtonItemOpen,ButtonItemSaveFile,ButtonItemMinimode,ButtonItemUndo,ButtonItemRedo"
                End Select
            Else
                ' CStr of the stored text; numeric values written by SetUserSettingNumeric come
                ' back as their decimal text, e.g. "5".
                val = CStr(dr(setting))
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return val
    End Function
    ''' <summary>
    ''' Reports through the Boolean result whether setter was assigned. setter is changed only when
    ''' the stored value parses and lies within minval..maxval inclusive, so callers should preload
    ''' it with their fallback.
    ''' </summary>
    Friend Function GetUserSettingNumeric(field As settingprops, ByRef setter As Integer, minval As Integer, maxval As Integer) As Boolean
        Dim val As Integer = 0
        Try
            ' val is 0 here, so this returns False through the implicit Integer-to-Boolean
            ' conversion, leaving setter untouched.
            If _settings Is Nothing Then Return val
            Dim setting As String = [Enum].GetName(GetType(settingprops), field).ToLower
            Dim dr As DataRow = _settings.Item(0)
            If dr(setting) Is DBNull.Value Then
                ' An unset cell also yields False with setter unchanged.
                Return val
            End If
            ' CInt on the stored text, e.g. "300" gives 300; text that is not a number throws and
            ' is handled by the Catch below, which returns False.
            val = CInt(dr(setting))
            ' The nested Selects form a range test. With minval 0 and maxval 1000, a stored 300
            ' sets setter to 300 and returns True. A stored 5000 falls through both Selects and
            ' reaches End Function, so the default result False comes back.
            Select Case val
                Case Is >= minval
                    Select Case val
                        Case Is <= maxval
                            setter = val
                            Return True
                    End Select
            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' The Integer is stored into a String column, so it is kept as text, e.g. 5 becomes "5".
    ''' Failures such as settings not loaded are logged rather than raised.
    ''' </summary>
    Friend Sub SetUserSettingNumeric(field As settingprops, value As Integer)
        Try
            Dim setting As String = [Enum].GetName(GetType(settingprops), field).ToLower
            Dim dr As DataRow = _settings.Item(0)
            dr.Item(setting) = value
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' No error handling here: if settings are not loaded or row 0 is missing, the exception
    ''' reaches the caller. Inside InsertDefaultValues it stops the remaining defaults.
    ''' </summary>
    Friend Sub SetUserSettingBoolean(field As settingprops, value As Boolean)
        Dim setting As String = [Enum].GetName(GetType(settingprops), field).ToLower
        Dim dr As DataRow = _settings.Item(0)
        ' True or False is stored as the text "True" or "False" in the String column, which
        ' GetUserSettingBoolean reads back with CBool.
        dr.Item(setting) = value
    End Sub
    ''' <summary>
    ''' As with the Boolean setter, exceptions are not caught here; any value is stored as given
    ''' into row 0.
    ''' </summary>
    Friend Sub SetUserSettingString(field As settingprops, value As String)
        Dim setting As String = [Enum].GetName(GetType(settingprops), field).ToLower
        Dim dr As DataRow = _settings.Item(0)
        dr.Item(setting) = value
    End Sub
    ''' <summary>
    ''' Builds an empty schema with one System.String column per enum member, in enum order, all
    ''' names lowercased. Because every column is text, the typed getters must convert on read.
    ''' </summary>
    Private Function CreateDB(tablename As String) As DataSet
        Dim val As New DataSet()
        Dim tbl As New DataTable(tablename)
        Dim col As DataColumn
        ' Enum.GetNames covers every member, so adding a member to settingprops adds its column
        ' with no other change here.
        For Each name As String In [Enum].GetNames(GetType(settingprops))
            col = New DataColumn(name.ToLower, Type.GetType("System.String"))
            tbl.Columns.Add(col)
        Next
        val.Tables.Add(tbl)
        Return val
    End Function
    ''' <summary>
    ''' The table is rebuilt from the enum on every load, so columns missing from an older file
    ''' still exist and read as DBNull. Any exception is logged, and the module may then be left
    ''' with no settings.
    ''' </summary>
    Friend Sub LoadUserSettings(name As String, filename As String)
        Try
            Dim flagFromCreate As Boolean = False
            _db = CreateDB("usersettings")
            If FileIO.FileSystem.FileExists(filename) Then
                ' Despite its name, this flag is True when the file exists; it is what keeps
                ' InsertDefaultValues from overwriting loaded values.
                flagFromCreate = True
                ' ReadXml loads into the schema made by CreateDB, so stored values land in the
                ' matching lowercase columns.
                _db.ReadXml(filename)
            Else
                ' A new file gets a single empty row, so every later Item(0) access has a row to
                ' use.
                _db.Tables("usersettings").Rows.Add(_db.Tables("usersettings").NewRow)
            End If
            _settings = _db.Tables("usersettings").Rows
            ' Defaults are written only for a new file; a loaded file keeps its values, and any of
            ' its empty columns fall back to the getter defaults.
            If Not flagFromCreate Then InsertDefaultValues()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Fills row 0 with starting values through the Set methods. Members not set here, such as
    ''' UploadUserName or CertOnSave, stay DBNull and use the getter defaults. One Try covers all
    ''' calls, so the first exception skips every default after it.
    ''' </summary>
    Private Sub InsertDefaultValues()
        'Insert some default values
        Try
            SetUserSettingBoolean(settingprops.QCSExecuteOnDoubleClick, True)
            SetUserSettingBoolean(settingprops.QCSExecuteOnEnter, True)
            SetUserSettingBoolean(settingprops.AutoCorrectSyntaxErrors, False)
            SetUserSettingBoolean(settingprops.OpenHelpAutomatically, True)
            SetUserSettingBoolean(settingprops.TOCToggle, False)
            SetUserSettingBoolean(settingprops.AutoSaveDocuments, True)
            SetUserSettingNumeric(settingprops.AutoSaveInterval, 5)
            SetUserSettingString(settingprops.CertHash, "")
            SetUserSettingBoolean(settingprops.FilterErrorCommands, False)
            SetUserSettingBoolean(settingprops.ShowPropCategories, False)
            SetUserSettingBoolean(settingprops.AutoStepDisabled, False)
            SetUserSettingNumeric(settingprops.AutoStepDelay, 300)
            SetUserSettingBoolean(settingprops.DoNotFilterIdenticalHistory, False)
            SetUserSettingBoolean(settingprops.RibbonMinimized, False)
            SetUserSettingBoolean(settingprops.UseVariableWidthFonts, False)
            SetUserSettingBoolean(settingprops.EditorPSLineNumbering, True)
            SetUserSettingBoolean(settingprops.EditorPSShowLineEndings, False)
            SetUserSettingBoolean(settingprops.EditorPSShowWhitespace, False)
            SetUserSettingBoolean(settingprops.EditorPSWordWrap, False)
            SetUserSettingNumeric(settingprops.TabSize, 4)
            SetUserSettingBoolean(settingprops.AutoConvertTabs, False)
            SetUserSettingBoolean(settingprops.EditorPSShowWhitetabs, False)
            SetUserSettingString(settingprops.EditorFontFace, "Courier New")
            ' The Integer value of FontStyle.Regular (0) is passed where a String is expected and
            ' is stored as the text "0".
            SetUserSettingString(settingprops.EditorFontStyle, CInt(FontStyle.Regular))
            SetUserSettingNumeric(settingprops.EditorFontSize, 10)
            SetUserSettingBoolean(settingprops.Maximized, False)
            SetUserSettingBoolean(settingprops.EnableAutoIntellisense, False)
            ' Expands the USERNAME environment variable when the defaults are created, so the
            ' stored value is fixed text rather than a reference to the variable.
            SetUserSettingString(settingprops.SnippetAuthor, Environment.ExpandEnvironmentVariables("%USERNAME%"))
            SetUserSettingBoolean(settingprops.RunWizardAlways, False)
            SetUserSettingNumeric(settingprops.MiniModeOpacity, 88)
            SetUserSettingBoolean(settingprops.ShowDebugMsgExternal, False)
            SetUserSettingBoolean(settingprops.ShowDebugMsgInternal, False)
            SetUserSettingBoolean(settingprops.ConvertFilenameLowercase, False)
            SetUserSettingBoolean(settingprops.WizardRun, False)
            SetUserSettingBoolean(settingprops.AllowCtrlCForClip, False)
            SetUserSettingBoolean(settingprops.AlternateMenuEnabled, True)
            SetUserSettingBoolean(settingprops.AutoBufferAutoExpand, True)
            SetUserSettingBoolean(settingprops.AutoBufferAutoShrink, False)
            SetUserSettingBoolean(settingprops.AutomaticIntellisense, True)
            SetUserSettingBoolean(settingprops.AutoSizeHorizontal, True)
            SetUserSettingNumeric(settingprops.DiscardMode, 0)
            SetUserSettingNumeric(settingprops.UIStyle, 0)
            SetUserSettingBoolean(settingprops.EnableFormMove, False)
            SetUserSettingBoolean(settingprops.EnableShiftOverride, True)
            SetUserSettingNumeric(settingprops.IntellisenseMode, 2)
            SetUserSettingBoolean(settingprops.LoadSettings, True)
            SetUserSettingBoolean(settingprops.QuickEditEnabled, True)
            SetUserSettingBoolean(settingprops.SaveAlias, False)
            SetUserSettingBoolean(settingprops.SaveDock, True)
            SetUserSettingBoolean(settingprops.SaveFont, True)
            SetUserSettingBoolean(settingprops.SaveHistory, True)
            SetUserSettingNumeric(settingprops.SaveLocation, 1)
            SetUserSettingBoolean(settingprops.SaveSettings, True)
            SetUserSettingBoolean(settingprops.SaveWindowPosition, True)
            SetUserSettingBoolean(settingprops.ScriptDotSource, True)
            SetUserSettingBoolean(settingprops.ScriptDebuggerEnabled, False)
            SetUserSettingBoolean(settingprops.ShowWizard, True)
            SetUserSettingBoolean(settingprops.SkipProfile1, False)
            SetUserSettingBoolean(settingprops.SkipProfile2, False)
            SetUserSettingBoolean(settingprops.SkipProfile3, False)
            SetUserSettingBoolean(settingprops.SkipProfile4, False)
            SetUserSettingBoolean(settingprops.SkipProfile5, False)
            SetUserSettingBoolean(settingprops.DirectEditorEnabled, True)
            SetUserSettingNumeric(settingprops.DirectEditorHeight, 30)
            ' Form size and position defaults are in pixels as plain integers; they are read back
            ' through GetUserSettingNumeric, whose range check the caller chooses.
            SetUserSettingNumeric(settingprops.FormHeight, 768)
            SetUserSettingNumeric(settingprops.FormWidth, 1024)
            SetUserSettingNumeric(settingprops.FormTop, 69)
            SetUserSettingNumeric(settingprops.FormLeft, 69)
            SetUserSettingBoolean(settingprops.DontAutoCaseCorrect, False)
            SetUserSettingBoolean(settingprops.DoNotShowFontPreview, False)
            SetUserSettingNumeric(settingprops.PreviewFontSize, 7)
            SetUserSettingString(settingprops.PreviewFontFace, "Lucida Console")
            SetUserSettingBoolean(settingprops.MiniModeOnOFF, False)
            SetUserSettingString(settingprops.SnapinList, "")   ' [System.String]::Empty
            SetUserSettingBoolean(settingprops.DoNotAskExecutionPolicy, False)
            SetUserSettingBoolean(settingprops.ShowExecuteWarning, True)
            SetUserSettingBoolean(settingprops.DoNotAskDownloadScript, False)
            SetUserSettingString(settingprops.ModuleList, "")
            SetUserSettingString(settingprops.PSPVersion, "")
            SetUserSettingBoolean(settingprops.PersistedModules, False)
            SetUserSettingBoolean(settingprops.PersistedSnapins, False)
            SetUserSettingBoolean(settingprops.SyntaxCheckOnOff, True)
            'databound properties 
            SetUserSettingBoolean(settingprops.RemoteRunSilent, False)
            SetUserSettingNumeric(settingprops.RemoteLastRunIndex, 0)
            'Self fill properties
            SetUserSettingString(settingprops.EmailSetting, "")
            SetUserSettingBoolean(settingprops.DoNotAskSetupRemoting, False)
            SetUserSettingString(settingprops.DefaultNetworkShare, "")
            SetUserSettingBoolean(settingprops.UseTimestampServer, False)
            ' Stored only as a string; whether it is used depends on the UseTimestampServer
            ' setting, which defaults to False just above.
            SetUserSettingString(settingprops.TimestampServer, "http://timestamp.verisign.com/scripts/timstamp.dll")
            SetUserSettingBoolean(settingprops.UseOutGridView, False)
            SetUserSettingBoolean(settingprops.EchoRemoteExecute, False)
            'a string list of items the first number if we wish to autoopen the bar after SP1 2nd . and then the items
            SetUserSettingString(settingprops.MainQATSetting, "0,ButtonItemNew,ButtonItemOpen,ButtonItemSaveFile,ButtonItemMinimode,ButtonItemUndo,ButtonItemRedo")
            ' All four colour parts default to 0 and are stored as separate numeric text columns.
            SetUserSettingNumeric(settingprops.UIColorA, 0)
            SetUserSettingNumeric(settingprops.UIColorR, 0)
            SetUserSettingNumeric(settingprops.UIColorG, 0)
            SetUserSettingNumeric(settingprops.UIColorB, 0)
            SetUserSettingBoolean(settingprops.RibbonControlPSPExpanded, True)
            SetUserSettingBoolean(settingprops.UseTemplates, True)
            SetUserSettingBoolean(settingprops.WriteDebug, False)
            SetUserSettingBoolean(settingprops.WriteDebugAll, False)
            SetUserSettingNumeric(settingprops.WriteDebugMode, 0)
            SetUserSettingBoolean(settingprops.ErrorListAutoHide, False)
            SetUserSettingString(settingprops.SCCPlugin64, "None")
            SetUserSettingString(settingprops.SCCPlugin, "None")
            SetUserSettingBoolean(settingprops.AutomaticLoading, True)
            SetUserSettingBoolean(settingprops.MConsoleState, False)
            SetUserSettingString(settingprops.Encoding, "Default")
            SetUserSettingBoolean(settingprops.OpenLastOpened, False)
            SetUserSettingBoolean(settingprops.CheckForCacheData, False)
            SetUserSettingBoolean(settingprops.DoBuildCache, True)
            ' Plain text default, which GetUserSettingString returns as stored.
            SetUserSettingString(settingprops.LastQCOpened, "Getting Started")
            SetUserSettingBoolean(settingprops.GetLastAccessed, False)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Save the settings to disk
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Friend Sub _SaveUserSettings(name As String)
        ' Requires LoadUserSettings to have run, since _db is Nothing until then and WriteXml
        ' would throw without error handling.
        Dim SettingFolder = FolderFactory.GetFolder( _
        FolderFactory.FolderType.Settings)
        ' The name becomes part of the file name, e.g. "admin" gives usersetting_admin.xml inside
        ' the settings folder.
        Dim settingsPath = Path.Combine(SettingFolder, "usersetting_" & name & ".xml")
        ' Writes data only, without a schema, which is enough because LoadUserSettings rebuilds
        ' the schema from the enum before reading.
        _db.WriteXml(settingsPath)
    End Sub
    ''' <summary>
    ''' Save the settings to disk
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub _SaveUserSettingsPath(ByVal filename As String)
        ' Writes to the exact path given, so it pairs with LoadUserSettings called on the same
        ' filename; an existing file at that path is overwritten.
        _db.WriteXml(filename)
    End Sub
End Module
