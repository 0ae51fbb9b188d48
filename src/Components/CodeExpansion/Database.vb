' Keeps code-completion caches in shared DataSets: editor entries, remote connections, a main set
' of snap-ins, modules, commands, parameters, providers and about topics, WMI namespaces and
' classes, and per-name .NET documentation. Each Create method builds an empty schema of
' lower-cased string columns, each Load method fills it from a GZip-compressed XML file, and each
' Save method overwrites that file. SetupInit must run first to set the cache paths and open
' runspaceHelp, and LoadMainDatabase and LoadWMIDatabase must precede the Update and WMI methods,
' which index those sets directly. The provider, snap-in and module updates query PowerShell
' through runspaceHelp and, unless forced, skip entries whose stored version still matches.
Imports System.Management.Automation
Imports System.Data
Imports System.Management
Imports System.Management.Automation.Runspaces
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.GZip
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Reflection
Imports System.Web
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Components.CodeExpansion
    ''' <summary>
    ''' Every member besides the empty constructor is Shared, so the process holds one copy of each
    ''' cache and an instance carries no state of its own.
    ''' </summary>
    Friend Class Database
        ''' <summary>
        ''' Starts as Nothing; LoadRemoteDatabase creates the Remote schema on first use, so
        ''' GetRemoteDatabase returns Nothing until that call.
        ''' </summary>
        Private Shared _remoteDatabase As DataSet
        ''' <summary>
        ''' Nothing until LoadEditorDatabase runs; DeleteEditorItem indexes it without a check, so
        ''' the load has to come first.
        ''' </summary>
        Private Shared _editorDatabase As DataSet
        ''' <summary>
        ''' Nothing until LoadMainDatabase runs; the provider, snap-in, module and about update
        ''' paths and GetDescriptionForCmdlet read its tables directly.
        ''' </summary>
        Private Shared _mainDatabase As DataSet
        ''' <summary>
        ''' Nothing until LoadWMIDatabase runs; GetWMIClassesAsString and GetWMINamespaceAsString
        ''' read its tables, so that load must come first.
        ''' </summary>
        Private Shared _wmiDatabase As DataSet
        ''' <summary>
        ''' Namespace paths, such as root\cimv2, whose child enumeration threw in GetNamespaces;
        ''' GetWMIClassesAsString skips the class scan for them. Keys are matched case-sensitively.
        ''' </summary>
        Private Shared _failed As New Dictionary(Of String, Boolean)
        ''' <summary>
        ''' Documentation sets keyed by the lower-cased name given to LoadNETDatabase;
        ''' SaveNETDatabase writes each one back as &lt;key&gt;.bin in _cachefolder.
        ''' </summary>
        Shared _NETDatabase As New Dictionary(Of String, DataSet)
        ''' <summary>
        ''' Path of codecompletion.bin under _cachefolder; set by SetupInit and used by
        ''' LoadMainDatabase and SaveMainDatabase.
        ''' </summary>
        Private Shared _dbname As String = ""
        ''' <summary>
        ''' Path of wmi.bin under _cachefolder, set by SetupInit and shared by LoadWMIDatabase and
        ''' SaveWMIDatabase.
        ''' </summary>
        Private Shared _dbnamewmi As String = ""
        Private Shared _cacheDesc As New Dictionary(Of String, String)
        ''' <summary>
        ''' Parsed help documents keyed by the lower-cased path of the XML file, so each file is
        ''' loaded from disk once per process.
        ''' </summary>
        Private Shared _cacheXML As New Dictionary(Of String, XmlDocument)
        ''' <summary>
        ''' Maps a lower-cased assembly location to the help path GetHelpFile chose for it,
        ''' including paths that turned out not to exist, so the folder search runs once per
        ''' assembly.
        ''' </summary>
        Private Shared _cacheFileName As New Dictionary(Of String, String)
        ''' <summary>
        ''' One flag shared by both WMI lookups; while one is scanning, a call to either returns
        ''' Nothing at once instead of starting a second scan, so callers must accept Nothing.
        ''' </summary>
        Private Shared _busy As Boolean
        ''' <summary>
        ''' Namespace list memoized by GetWMINamespaceAsString; once set it is returned as is and
        ''' the Namespaces table is not read again.
        ''' </summary>
        Private Shared __WMINamespaces As String()
        ''' <summary>
        ''' Class lists memoized per lower-cased namespace; each string is a class name and its HTML
        ''' description joined by Chr(254).
        ''' </summary>
        Private Shared __WMIClasses As New Dictionary(Of String, String())
        ''' <summary>
        ''' The configuration runspaceHelp was built from; UpdateCmdletsForSnapin adds snap-ins
        ''' outside the built-in families to it.
        ''' </summary>
        Public Shared runspaceConfigurationHelp As RunspaceConfiguration
        ''' <summary>
        ''' Runspace behind each PowerShell query made in Database, opened by SetupInit and closed
        ''' by ObjectClose; its pipelines are invoked synchronously.
        ''' </summary>
        Public Shared runspaceHelp As Runspace
        Private Shared updateHandled As Boolean

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Starts True and is set False the first time UpdateCmdletsForSnapin checks, without
        ''' force, a snap-in whose name begins with microsoft.powershell; nothing else in Database
        ''' reads it.
        ''' </summary>
        Private Shared langConflict As Boolean = True


        ''' <summary>
        ''' Builds both cache paths from _cachefolder and opens runspaceHelp from a fresh
        ''' configuration. Any exception is logged and swallowed, so the caller cannot tell it
        ''' failed; if Open throws, for example, runspaceHelp exists but is not open and
        ''' DefaultRunspace stays unset.
        ''' </summary>
        Friend Shared Sub SetupInit()
            Try
                _dbname = Path.Combine(_cachefolder, "codecompletion.bin")
                _dbnamewmi = Path.Combine(_cachefolder, "wmi.bin")
                ' The configuration object is kept in its own field so snap-ins can be added to it
                ' after the runspace is open.
                runspaceConfigurationHelp = RunspaceConfiguration.Create()
                runspaceHelp = RunspaceFactory.CreateRunspace(runspaceConfigurationHelp)
                CLog.WriteLog("RunspaceHelp Create : " + Now.ToString)
                runspaceHelp.Open()
                CLog.WriteLog("RunspaceHelp Open : " + Now.ToString)
                ' DefaultRunspace is per thread, so only the thread that ran SetupInit gets
                ' runspaceHelp as its default.
                Runspace.DefaultRunspace = runspaceHelp
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' Closes runspaceHelp; any method that builds a pipeline on it afterwards will throw, so
        ''' this belongs at shutdown after the caches are saved.
        ''' </summary>
        Friend Shared Sub ObjectClose()
            CLog.WriteLog("RunspaceHelp Close : " + Now.ToString)
            runspaceHelp.Close()
        End Sub
        ''' <summary>
        ''' Returns the shared set itself, so edits a caller makes are what SaveWMIDatabase later
        ''' writes.
        ''' </summary>
        Friend Shared Function GetWMIDatabase() As DataSet
            Return _wmiDatabase
        End Function
        ''' <summary>
        ''' Returns the shared editor set; changes made through it are what SaveEditorDatabase
        ''' writes.
        ''' </summary>
        Friend Shared Function GetEditorDatabase() As DataSet
            Return _editorDatabase
        End Function
        ''' <summary>
        ''' sSelectKey is a DataTable.Select filter expression, for example type='x' and line='3',
        ''' matched case-insensitively by default; every matching row is deleted.
        ''' </summary>
        Friend Shared Function DeleteEditorItem(ByVal sSelectKey As String) As Boolean

            ' The Select happens outside the Try, so a bad filter expression or a set that was
            ' never loaded throws to the caller rather than returning False.
            Dim dr As DataRow() = _editorDatabase.Tables("Editor").Select(sSelectKey)
            Try
                For Each row As DataRow In dr
                    ' Delete marks a loaded row Deleted, or removes a row added since the last
                    ' AcceptChanges outright; either way it no longer appears in what
                    ' SaveEditorDatabase writes.
                    row.Delete()
                Next

                Return True
            Catch ex As Exception

                Return False
            End Try

        End Function
        Friend Shared Function GetRemoteDatabase() As DataSet
            Return _remoteDatabase
        End Function
        ''' <summary>
        ''' Returns the shared main set, or Nothing before LoadMainDatabase.
        ''' </summary>
        Friend Shared Function GetMainDatabase() As DataSet
            Return _mainDatabase
        End Function
        ''' <summary>
        ''' Builds a new set with one Editor table of eight string columns; LoadEditorDatabase calls
        ''' it once and then reads the saved rows into these columns.
        ''' </summary>
        Friend Shared Function CreateEditorDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn
            dt = New DataTable("Editor")
            ' The split order fixes the column order, and WriteXml emits each row's elements in
            ' that order.
            Dim command As String = "Type;Document_Filename;StartOff;Endoff;ParseData;Line;Text;psid"
            For Each s As String In command.Split(";")
                ' Column names are lower-cased, e.g. StartOff becomes startoff.
                ' DataColumnCollection lookups ignore case when the name is unique, which is why
                ' other methods can still write dr("Name") or row2("Version").
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)
            Return ds
        End Function

        ''' <summary>
        ''' Thirteen columns, all typed String, so ports, limits and flags are stored as text and
        ''' must be parsed by whoever reads them.
        ''' </summary>
        Friend Shared Function CreateRemoteDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("Remote")
            Dim command As String = "Name;Computers;Username;Password;Authentication;Port;ThrottleLimit;AllowRedirection;UseSSL;HideComputerName;SelectedIndex;ConnectionURI;ApplicationName"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)
            Return ds
        End Function
        ''' <summary>
        ''' Returns a new Solution set on each call; Database keeps no reference to it, so loading
        ''' and saving stay with the caller.
        ''' </summary>
        Friend Shared Function CreateSolutionsDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("Solution")
            Dim command As String = "Name;Path;Description;Visable;AutoSave"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)
            Return ds
        End Function
        ''' <summary>
        ''' Builds the eight tables of the main cache. Cmdlets and ModuleCommands rows each carry a
        ''' GUID that their CmdletParameters rows repeat, the only link between a command and its
        ''' parameters; Snapins and Modules record which version and appVersion were scanned, so an
        ''' update can skip unchanged entries.
        ''' </summary>
        Private Shared Function CreateMainDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("COMMember")
            Dim command As String = "Name;Guid;Description;HelpTopic;HelpFile"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' Topic names; the add methods set Snapin to about for each topic they add.
            dt = New DataTable("About")
            command = "Name;Snapin;Version"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' One row per provider name; UpdateProviders compares name and version here to decide
            ' whether to rescan.
            dt = New DataTable("Providers")
            command = "Name;Description;Version"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' Snapin ties each cmdlet to its snap-in so UpdateCmdletsForSnapin can remove a
            ' snap-in's rows as a group.
            dt = New DataTable("Cmdlets")
            command = "Snapin;Name;Description;Definition;GUID"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' Records name, version and appVersion of each scanned module for the skip test in
            ' UpdateCmdletsForModule.
            dt = New DataTable("Modules")
            command = "Name;Version;AppVersion"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' Like Cmdlets but grouped by Module, holding both the cmdlets and the functions a
            ' module exports.
            dt = New DataTable("ModuleCommands")
            command = "Module;Name;Description;Definition;GUID"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            '' Create SnapIn Cache
            dt = New DataTable("Snapins")
            ' Snapins rows carry Assembly as well, and all four values must match for
            ' UpdateCmdletsForSnapin to skip a snap-in.
            command = "Name;Version;Assembly;AppVersion"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            ' Parameter rows shared by snap-in cmdlets and module commands; GUID is the only
            ' column linking them to their command.
            dt = New DataTable("CmdletParameters")
            command = "GUID;Name;Description"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            Return ds
        End Function
        ''' <summary>
        ''' One NETDocu table of signature and description; LoadNETDatabase builds one such set per
        ''' documentation name.
        ''' </summary>
        Private Shared Function CreateNetDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("NETDocu")
            Dim command As String = "Signature;Description"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            Return ds
        End Function

        ''' <summary>
        ''' Builds the WMI cache: Classes holds one row per class with its lower-cased namespace,
        ''' Update lists namespaces already scanned, and Namespaces lists the paths GetNamespaces
        ''' found.
        ''' </summary>
        Private Shared Function CreateWMIDatabase() As DataSet
            Dim ds As New DataSet
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("Classes")
            Dim command As String = "Name;Description;Namespace"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            '' Create Update Cache
            dt = New DataTable("Update")
            command = "Name"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            '' Create Namespace Cache
            dt = New DataTable("Namespaces")
            command = "Name;Status"
            For Each s As String In command.Split(";")
                dc = New DataColumn(s.ToLower, Type.GetType("System.String"))
                dt.Columns.Add(dc)
            Next
            ds.Tables.Add(dt)

            Return ds
        End Function
        ''' <summary>
        ''' Unlike the other loaders, the content is encrypted: the file is GZip-decompressed, read
        ''' as text, passed through ClassEncrypt.Decrypt and then parsed as XML into the Remote
        ''' table. Rows are added to whatever the set already holds.
        ''' </summary>
        Friend Shared Sub LoadRemoteDatabase(ByVal _strdbname As String)
            If _remoteDatabase Is Nothing Then
                _remoteDatabase = CreateRemoteDatabase()
            End If

            CLog.WriteLog("Checking existance of " + _strdbname)
            ' Without a file the freshly created schema stays empty but is not Nothing.
            If File.Exists(_strdbname) = True Then
                Try
                    CLog.WriteLog(_strdbname + " exists, loading.")
                    ' File.Open with only a FileMode asks for read and write access, which a
                    ' read-only file refuses; clearing the attribute first lets the open below
                    ' succeed. A failure here is logged and the open is still tried.
                    If IO.File.Exists(_strdbname) AndAlso (File.GetAttributes(_strdbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_strdbname, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If

                    Dim fsDB = File.Open(_strdbname, FileMode.Open)
                    Dim file_stream As Stream
                    ' The GZip wrapper decompresses on read; the text read from it is the
                    ' encrypted string SaveRemoteDatabase wrote.
                    file_stream = New GZipInputStream(fsDB)

                    Dim sr As New StreamReader(file_stream)
                    ' Decryption and XML errors are swallowed here without logging, and the
                    ' streams below are closed either way; the outer Catch only sees open and
                    ' stream errors.
                    Try
                        Dim str As String = sr.ReadToEnd
                        ' Reverses the ClassEncrypt.Encrypt step in SaveRemoteDatabase; the result
                        ' must be XML for the reader below.
                        Dim xmlDoc As String = ClassEncrypt.Decrypt(str)
                        Dim xr As XmlReader = XmlTextReader.Create(New StringReader(xmlDoc))
                        _remoteDatabase.ReadXml(xr, XmlReadMode.Auto)
                    Catch
                    End Try

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Loading " + _strdbname + " failed: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Same steps as LoadRemoteDatabase without decryption: the file holds plain compressed
        ''' XML, read straight into the Editor table whose columns CreateEditorDatabase defined.
        ''' </summary>
        Friend Shared Sub LoadEditorDatabase(ByVal _strdbname As String)
            If _editorDatabase Is Nothing Then
                _editorDatabase = CreateEditorDatabase()
            End If

            CLog.WriteLog("Checking existance of " + _strdbname)
            If File.Exists(_strdbname) = True Then
                Try
                    CLog.WriteLog(_strdbname + " exists, loading.")
                    If IO.File.Exists(_strdbname) AndAlso (File.GetAttributes(_strdbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_strdbname, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If

                    Dim fsDB = File.Open(_strdbname, FileMode.Open)
                    Dim file_stream As Stream
                    file_stream = New GZipInputStream(fsDB)

                    ' WriteXml stored data without a schema, so the columns created above are what
                    ' the elements map onto.
                    _editorDatabase.ReadXml(file_stream)

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Loading " + _strdbname + " failed: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Reads _dbname, so SetupInit must have run. The file holds the eight tables as plain
        ''' compressed XML; a failed read is logged and the set keeps its schema, so callers can
        ''' still query it.
        ''' </summary>
        Friend Shared Sub LoadMainDatabase()
            If _mainDatabase Is Nothing Then
                _mainDatabase = CreateMainDatabase()
            End If

            CLog.WriteLog("Checking existance of " + _dbname)
            If File.Exists(_dbname) = True Then
                Try
                    CLog.WriteLog(_dbname + " exists, loading.")
                    If IO.File.Exists(_dbname) AndAlso (File.GetAttributes(_dbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_dbname, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If

                    Dim fsDB = File.Open(_dbname, FileMode.Open)
                    Dim file_stream As Stream
                    file_stream = New GZipInputStream(fsDB)

                    _mainDatabase.ReadXml(file_stream)

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Loading " + _dbname + " failed: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Returns the documentation set for name, creating and caching it on the first call. The
        ''' key is name lower-cased, so System and system share one set. Only the first call for a
        ''' name looks at disk: it loads &lt;name&gt;.bin from _cachefolder, first copying the
        ''' bundled copy from Internal\BIN beside the executable when the cache lacks it. Later
        ''' calls return the cached set, even one left empty by a failed load.
        ''' </summary>
        Friend Shared Function LoadNETDatabase(ByVal name As String) As DataSet
            CLog.WriteLog("load DB " + name)
            If Not _NETDatabase.ContainsKey(name.ToLower) Then
                CLog.WriteLog("does not contain key " + name + ", creating")
                ' The empty set is stored before any file work, so a failed load still leaves an
                ' entry and is not retried during this process.
                _NETDatabase(name.ToLower) = CreateNetDatabase()
            Else
                CLog.WriteLog("Found DB: " + name.ToLower)
                Return _NETDatabase(name.ToLower)
            End If

            CLog.WriteLog("searching " + Path.Combine(_cachefolder, name + ".bin"))
            Dim db As String = Path.Combine(_cachefolder, name + ".bin")
            ' The bundled copy is consulted only when the cache has no file for this name.
            If Not File.Exists(db) Then
                Dim dbinternal As String = Path.Combine(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Internal\BIN"), name + ".bin")
                If File.Exists(dbinternal) Then
                    ' Copies without overwrite since the cache file is absent here; later saves
                    ' change only the cache copy, so the bundled file stays as shipped.
                    File.Copy(dbinternal, db)
                End If
            End If
            If File.Exists(db) Then
                CLog.WriteLog("file exists, loading")
                Try
                    If IO.File.Exists(db) AndAlso (File.GetAttributes(db) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(db, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If

                    Dim fsDB = File.Open(db, FileMode.Open)
                    Dim file_stream As Stream
                    file_stream = New GZipInputStream(fsDB)

                    ' Reads into the set cached under the lower-cased key, while the file name
                    ' itself used name as given.
                    _NETDatabase(name.ToLower).ReadXml(file_stream)

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
            Return _NETDatabase(name.ToLower)
        End Function

        ''' <summary>
        ''' Same pattern for wmi.bin at _dbnamewmi; a missing file leaves the three WMI tables
        ''' empty, which makes GetWMINamespaceAsString walk WMI from root.
        ''' </summary>
        Friend Shared Sub LoadWMIDatabase()

            If _wmiDatabase Is Nothing Then
                _wmiDatabase = CreateWMIDatabase()
            End If

            If IO.File.Exists(_dbnamewmi) = True Then
                Try
                    If (File.GetAttributes(_dbnamewmi) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_dbnamewmi, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If

                    Dim fsDB = File.Open(_dbnamewmi, FileMode.Open)
                    Dim file_stream As Stream
                    file_stream = New GZipInputStream(fsDB)

                    _wmiDatabase.ReadXml(file_stream)

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If


        End Sub
        ''' <summary>
        ''' Serializes the Remote set to XML text, encrypts it with ClassEncrypt.Encrypt, converts
        ''' it to ASCII bytes and writes them through a GZip stream. ASCII encoding turns any
        ''' character above 127 into a question mark, so only ASCII output from Encrypt round-trips
        ''' through LoadRemoteDatabase. Nothing is written while the set is Nothing.
        ''' </summary>
        Friend Shared Sub SaveRemoteDatabase(ByVal _strdbname As String)
            If _remoteDatabase IsNot Nothing Then
                Try
                    If IO.File.Exists(_strdbname) AndAlso (File.GetAttributes(_strdbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_strdbname, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If
                    ' FileMode.Create truncates an existing file at once, so from here on the old
                    ' content is gone even if the steps below fail.
                    Dim fsDB = File.Open(_strdbname, FileMode.Create)
                    Dim file_stream As Stream
                    file_stream = New GZipOutputStream(fsDB)

                    ' Errors in GetXml, Encrypt or Write are swallowed without logging; the
                    ' streams are still closed, and the truncated file then holds none of the
                    ' set's data.
                    Try

                        Dim str As String = _remoteDatabase.GetXml
                        str = ClassEncrypt.Encrypt(str)
                        Dim data() As Byte
                        data = System.Text.ASCIIEncoding.ASCII.GetBytes(str)
                        file_stream.Write(data, 0, data.Length)
                    Catch
                    End Try

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Writes the Editor set as plain compressed XML without a schema; LoadEditorDatabase
        ''' relies on CreateEditorDatabase to rebuild the columns before reading it back.
        ''' </summary>
        Friend Shared Sub SaveEditorDatabase(ByVal _strdbname As String)
            If _editorDatabase IsNot Nothing Then
                Try
                    If IO.File.Exists(_strdbname) AndAlso (File.GetAttributes(_strdbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_strdbname, FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If
                    ' Create truncates before writing, so an exception in WriteXml is logged after
                    ' the old content is already gone.
                    Dim fsDB = File.Open(_strdbname, FileMode.Create)
                    Dim file_stream As Stream
                    file_stream = New GZipOutputStream(fsDB)

                    _editorDatabase.WriteXml(file_stream)

                    file_stream.Close()
                    fsDB.Close()
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Writes the main set only when PlusHost.main.isIsenseInitialized is True or force is
        ''' True; otherwise it returns without touching the file. Or does not short-circuit, so
        ''' isIsenseInitialized is read even when force is True.
        ''' </summary>
        Friend Shared Sub SaveMainDatabase(ByVal force As Boolean)
            If PlusHost.main.isIsenseInitialized Or force = True Then
                If _mainDatabase IsNot Nothing Then
                    Try
                        If IO.File.Exists(_dbname) AndAlso (File.GetAttributes(_dbname) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            Try
                                IO.File.SetAttributes(_dbname, FileAttributes.Normal)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                            End Try
                        End If
                        Dim fsDB = File.Open(_dbname, FileMode.Create)
                        Dim file_stream As Stream
                        file_stream = New GZipOutputStream(fsDB)

                        ' No schema is written; LoadMainDatabase rebuilds the eight tables through
                        ' CreateMainDatabase before reading.
                        _mainDatabase.WriteXml(file_stream)

                        file_stream.Close()
                        fsDB.Close()
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes each cached documentation set to &lt;key&gt;.bin in _cachefolder under the same
        ''' gate as SaveMainDatabase. Each set has its own Try, so one failing file is logged and
        ''' the rest are still written.
        ''' </summary>
        Friend Shared Sub SaveNETDatabase(ByVal force As Boolean)
            If PlusHost.main.isIsenseInitialized Or force = True Then
                ' The loop enumerates the key collection, so nothing may add a set to _NETDatabase
                ' while it runs.
                For Each key As String In _NETDatabase.Keys
                    If _NETDatabase(key) IsNot Nothing Then
                        ' The saved name uses the lower-cased key, e.g. a set loaded as System.Xml
                        ' is written to system.xml.bin.
                        Dim strName As String = Path.Combine(_cachefolder, key + ".bin")
                        Try
                            If IO.File.Exists(strName) AndAlso (File.GetAttributes(strName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                Try
                                    IO.File.SetAttributes(strName, FileAttributes.Normal)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                End Try
                            End If
                            Dim fsDB = File.Open(strName, FileMode.Create)
                            Dim file_stream As Stream
                            file_stream = New GZipOutputStream(fsDB)
                            _NETDatabase(key).WriteXml(file_stream)

                            file_stream.Close()
                            fsDB.Close()
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Same gate and format for the WMI set at _dbnamewmi; UpdateWMI and
        ''' GetWMINamespaceAsString pass force True so their scans persist regardless of the editor
        ''' state.
        ''' </summary>
        Friend Shared Sub SaveWMIDatabase(ByVal force As Boolean)
            If PlusHost.main.isIsenseInitialized Or force = True Then
                If _wmiDatabase IsNot Nothing Then
                    Try
                        If IO.File.Exists(_dbnamewmi) AndAlso (File.GetAttributes(_dbnamewmi) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            Try
                                IO.File.SetAttributes(_dbnamewmi, FileAttributes.Normal)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                            End Try
                        End If
                        Dim fsDB = File.Open(_dbnamewmi, FileMode.Create)
                        Dim file_stream As Stream
                        file_stream = New GZipOutputStream(fsDB)

                        _wmiDatabase.WriteXml(file_stream)

                        file_stream.Close()
                        fsDB.Close()
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps a token from the editor to a help topic name. The rewrite rules run in order on a
        ''' lower-cased copy, and a later rule can overwrite an earlier one's result; the Select
        ''' then matches the final token exactly. When nothing matches, all adds keyword tests on
        ''' the whole text, and otherwise the input comes back in its original case, e.g. Get-Item
        ''' returns Get-Item.
        ''' </summary>
        Friend Shared Function ResolveTopic(ByVal testname As String, Optional ByVal all As Boolean = False) As String
            Dim result As String = testname
            testname = testname.ToLower
            ' A trailing asterisk counts as a wildcard only when the text before it has a letter
            ' and no dollar sign, e.g. get-* becomes wildcard, while a lone * or -* fails the test
            ' and is caught by the operator rule next.
            If testname.EndsWith("*") AndAlso Not testname.Contains("$") AndAlso testname.Trim.Length > 1 AndAlso Regex.Match(testname.Substring(0, testname.Length - 1), "[a-z]").Success Then
                testname = "wildcard"
            End If
            ' Any token ending in + - * / or %, e.g. $x+, becomes arop and resolves to
            ' about_arithmetic_operators.
            If Regex.Match(testname, "[\+\-\*\/\%]$").Success Then
                testname = "arop"
            End If
            ' Tokens ending in =, such as $a= or +=, collapse to = and resolve to
            ' about_assignment_operators.
            If testname.EndsWith("=") Then
                testname = "="
            End If
            If testname = "[ref]" Then
                testname = "typeref"
            End If
            ' Bracket endings collapse to the bare symbol, e.g. $list[ becomes [ and resolves to
            ' about_arrays; [ref] was already renamed typeref, so the ] rule does not take it.
            If testname.EndsWith("]") Then
                testname = "]"
            End If
            If testname.EndsWith("[") Then
                testname = "["
            End If
            If testname.EndsWith("@{") Then
                testname = "@{"
            End If
            If testname.EndsWith("@(") Then
                testname = "@("
            End If
            ' Keeps the text from the first dollar sign on, so foreach($_ becomes $_ and resolves
            ' to about_automatic_variables.
            If testname.Contains("$") Then
                testname = testname.Substring(testname.IndexOf("$"))
            End If
            If testname.EndsWith(",") Then
                testname = ","
            End If
            ' Drops one leading dash so parameters and operators match, e.g. -verbose reaches
            ' about_commonparameters and -eq about_comparison_operators.
            If testname.StartsWith("-") Then
                testname = testname.Substring(1)
            End If
            If testname.EndsWith("env:") Then
                testname = "env:"
            End If
            ' A backtick anywhere overrides the earlier rewrites and maps to
            ' about_escape_characters.
            If testname.Contains("`") Then
                testname = "`"
            End If
            ' Scope prefixes, e.g. $script:count, become scope and resolve to about_scopes.
            If testname.Contains("$local:") Or testname.Contains("$global:") Or testname.Contains("$script:") Or testname.Contains("$private:") Then
                testname = "scope"
            End If
            ' Catches $env:path, which no earlier rule changed, and sends it to
            ' about_environment_variables.
            If testname.StartsWith("$env:") Then
                testname = "env:"
            End If
            ' Exact matches on the rewritten token; most return an about_ topic name, while where
            ' returns the cmdlet name where-object.
            Select Case testname
                Case "wildcard"
                    Return "about_wildcards"
                Case "arop"
                    Return "about_arithmetic_operators"
                Case ",", "]", "[", "@("
                    Return "about_arrays"
                Case "="
                    Return "about_assignment_operators"
                Case "$$", "$?", "$^", "$_", "$args", "$debugpreference", "$error", "$erroractionpreference", "$foreach", "$home", "$input", "$lastexitcode", "$maximumaliascount", "$maximumdrivecount", "$maximumfunctioncount", "$maximumvariablecount", "$pshome", "$host", "$ofs", "$reporterrorshowexceptionclass", "$reporterrorshowinnerexception", "$reporterrorshowsource", "$reporterrorshowstacktrace", "$shouldprocesspreference", "$shouldprocessreturnpreference", "$stacktrace", "$verbosepreference", "$warningpreference"
                    Return "about_automatic_variables"
                Case "break"
                    Return "about_break"
                Case "verbose", "debug", "erroraction", "ea", "errorvariable", "outvariable", "outbuffer", "debug", "whatif", "confirm"
                    Return "about_commonparameters"
                Case "eq", "ne", "gt", "ge", "lt", "le", "like", "notlike", "replace", "ieq", "ine", "igt", "ige", "ilt", "ile", "ilike", "inotlike", "ireplace", "ceq", "cne", "cgt", "cge", "clt", "cle", "clike", "cnotlike", "creplace", "band", "bor", "is", "isnot"
                    Return "about_comparison_operators"
                Case "continue"
                    Return "about_continue"
                Case "env:"
                    Return "about_environment_variables"
                Case "`"
                    Return "about_escape_characters"
                Case "for"
                    Return "about_for"
                Case "foreach"
                    Return "about_foreach"
                Case "functions"
                    Return "about_functions"
                Case "$maximumhistorycount", "history"
                    Return "about_history"
                Case "if", "else", "elseif"
                    Return "about_if"
                Case "and", "or", "not", "!"
                    Return "about_logical_operators"
                Case "f", ">", ">>", "<", "2>>", "2>"
                    Return "about_operators"
                Case "|"
                    Return "about_pipelines"
                Case """", "'"
                    Return "about_quoting_rules"
                Case "typeref"
                    Return "about_ref"
                Case "match", "imatch", "cmatch", "notmatch", "inotmatch", "cnotmatch"
                    Return "about_regular_expressions"
                Case "scope"
                    Return "about_scopes"
                Case "}", "{"
                    Return "about_script_blocks"
                Case "switch"
                    Return "about_switch"
                Case "where"
                    Return "where-object"
                Case "while"
                    Return "about_while"
                Case "*", "?"
                    Return "about_wildcards"
                Case Else
            End Select
            ' Keyword tests on the original text, lower-cased, applied only when all is True and
            ' no case above returned; the first matching word wins, e.g. myhashtable gives
            ' about_hash_tables.
            If all Then
                Dim name As String = result.ToLower
                If name.Contains("alias") Then
                    Return "about_aliases"
                End If
                If name.Contains("array") Then
                    Return "about_arrays"
                End If
                If name.Contains("hash") Then
                    Return "about_hash_tables"
                End If
                If name.Contains("compar") Then
                    Return "about_comparison_operators"
                End If
                If name.Contains("environment") Then
                    Return "about_environment_variables"
                End If
                If name.Contains("escape") Then
                    Return "about_escape_characters"
                End If
            End If
            ' Unmatched input comes back unchanged, original case included.
            Return result
        End Function
        ''' <summary>
        ''' Shows a progress message and then adds about topics; force is passed on but not used by
        ''' UpdateStandardAbout, which only adds names not yet in the About table. Errors are
        ''' logged.
        ''' </summary>
        Friend Shared Sub UpdateDBAbout(ByVal force As Boolean)
            Try
                _mainapp.ShowProgressPanel("Reading About Topics...", True)
                UpdateStandardAbout(force)
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub
        Friend Shared Sub UpdateDBProviders(ByVal force As Boolean)
            ' Each entry is name, description and version joined by tabs. GetRegisteredProviders
            ' returns Nothing if _isExiting turns True between its two checks, which the test
            ' below covers.
            providers = GetRegisteredProviders()
            If providers IsNot Nothing Then
                For Each provider As String In providers
                    Try
                        ' Checked before each provider so shutdown stops the scan between entries;
                        ' each provider has its own Try, so one failure is logged and the loop
                        ' goes on.
                        If _isExiting Then Exit For
                        CLog.WriteLog("provider " + provider + " " + Now.ToString + " RunspaceHelp State : " + runspaceHelp.RunspaceStateInfo.ToString)
                        Dim pc() As String = provider.Split(Chr(9))
                        Dim pn As String = pc(0)
                        _mainapp.ShowProgressPanel("Analyzing Provider: " + pn, True)
                        UpdateProviders(provider, force)
                        ' Reason holds the exception behind the runspace's current state, if any;
                        ' it is logged after each provider scan to trace a scan that broke
                        ' runspaceHelp.
                        If runspaceHelp.RunspaceStateInfo.Reason IsNot Nothing Then
                            CLog.WriteLog("RunspaceHelp Reason : " + runspaceHelp.RunspaceStateInfo.Reason.ToString)
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try

                Next
            End If
        End Sub
        ''' <summary>
        ''' Entries come as name, version and assembly name joined by tabs. Registered and loaded
        ''' snap-ins are both listed, so a name can appear twice; without force, the second visit
        ''' finds the Snapins row the first one wrote and stops early.
        ''' </summary>
        Friend Shared Sub UpdateDBSnapins(ByVal force As Boolean)
            snapins = GetRegisteredSnapins()
            If snapins IsNot Nothing Then
                For Each snapin As String In snapins
                    Try
                        If _isExiting Then Exit For
                        CLog.WriteLog("snapin " + snapin + " " + Now.ToString + " RunspaceHelp State : " + runspaceHelp.RunspaceStateInfo.ToString)
                        Dim pc() As String = snapin.Split(Chr(9))
                        Dim pn As String = pc(0)
                        _mainapp.ShowProgressPanel("Analyzing Snap-In: " + pn, True)
                        UpdateCmdletsForSnapin(snapin, force)
                        If runspaceHelp.RunspaceStateInfo.Reason IsNot Nothing Then
                            CLog.WriteLog("RunspaceHelp Reason : " + runspaceHelp.RunspaceStateInfo.Reason.ToString)
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try


                Next
            End If
        End Sub
        ''' <summary>
        ''' Runs only on PowerShell 2 or later. SQLPS is looked for and scanned first in its own
        ''' pass, setting _IsSQLPSInstall, and the second pass scans every other module and skips
        ''' SQLPS. _isExiting ends the whole method, not just the loop.
        ''' </summary>
        Friend Shared Sub UpdateDBModules(ByVal force As Boolean)
            If PSVersion IsNot Nothing AndAlso PSVersion.Major >= 2 Then
                modules = GetRegisteredModules()
                If modules IsNot Nothing Then
                    For Each module_ As String In modules
                        If _isExiting Then Exit Sub
                        Dim pc() As String = module_.Split(Chr(9))
                        Dim pn As String = pc(0)
                        If pn.ToUpper = "SQLPS" Then
                            Try
                                _IsSQLPSInstall = True
                                _mainapp.ShowProgressPanel("Analyzing Module: " + pn, True)
                                CLog.WriteLog("modules " + module_ + " " + Now.ToString + " RunspaceHelp State : " + runspaceHelp.RunspaceStateInfo.ToString)
                                UpdateCmdletsForModule(module_, force)
                                If runspaceHelp.RunspaceStateInfo.Reason IsNot Nothing Then
                                    CLog.WriteLog("RunspaceHelp Reason : " + runspaceHelp.RunspaceStateInfo.Reason.ToString)
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                            End Try
                            ' Only one SQLPS entry is scanned; the loop stops after it even if the
                            ' scan failed.
                            Exit For
                        End If
                    Next
                    For Each module_ As String In modules
                        If _isExiting Then Exit Sub
                        Try
                            Dim pc() As String = module_.Split(Chr(9))
                            Dim pn As String = pc(0)
                            If pn.ToUpper = "SQLPS" Then Continue For

                            _mainapp.ShowProgressPanel("Analyzing Module: " + pn, True)
                            CLog.WriteLog("modules " + module_ + " " + Now.ToString + " RunspaceHelp State : " + runspaceHelp.RunspaceStateInfo.ToString)
                            UpdateCmdletsForModule(module_, force)
                            If runspaceHelp.RunspaceStateInfo.Reason IsNot Nothing Then
                                CLog.WriteLog("RunspaceHelp Reason : " + runspaceHelp.RunspaceStateInfo.Reason.ToString)
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try


                    Next

                End If
            End If
        End Sub
        ''' <summary>
        ''' Visits every known namespace so each one is scanned and marked in the Update table.
        ''' Without a namespace list (Nothing, as when WMI cannot be queried) none is visited.
        ''' Afterwards the WMI cache is saved with force, whatever the editor state is.
        ''' </summary>
        Friend Shared Sub UpdateWMI()
            For Each namespace_ As String In If(GetWMINamespaceAsString(), New String() {})
                Try
                    If _isExiting Then Exit Sub
                    CLog.WriteLog("wmi " + namespace_ + " " + Now.ToString + " RunspaceHelp State : " + runspaceHelp.RunspaceStateInfo.ToString)
                    ' force is not read inside GetWMIClassesAsString; a namespace already memoized
                    ' in __WMIClasses returns at once, and one already in the Update table gets
                    ' its rows from the cache instead of WMI.
                    GetWMIClassesAsString(namespace_, True)
                    If runspaceHelp.RunspaceStateInfo.Reason IsNot Nothing Then
                        CLog.WriteLog("RunspaceHelp Reason : " + runspaceHelp.RunspaceStateInfo.Reason.ToString)
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            Next
            SaveWMIDatabase(True)
        End Sub
        ''' <summary>
        ''' Takes a tab-joined entry from GetRegisteredProviders: name, description, then version;
        ''' the description lands in full and is not stored. Without force, a row with the same name
        ''' and version means the provider is current and nothing happens; rows with other versions
        ''' are deleted and a fresh row is added, e.g. stored 1.0 and found 2.0 removes the 1.0 row.
        ''' With force, all rows for the name are replaced.
        ''' </summary>
        Friend Shared Sub UpdateProviders(ByVal name As String, ByVal force As Boolean)
            Dim cols() As String = name.Split(Chr(9))
            name = cols(0)
            Dim full As String = cols(1)
            Dim version As String = cols(2)
            Try
                If force = False Then

                    Dim dr As DataRow() = _mainDatabase.Tables("Providers").Select("name='" & name & "' and Version='" & version & "'")
                    If dr.Length = 0 AndAlso _mainDatabase.Tables("Providers").Select("name='" & name & "'").Length > 0 Then
                        For Each row As DataRow In _mainDatabase.Tables("Providers").Select("name='" & name & "'")
                            row.Delete()
                        Next
                    End If
                    If dr.Length > 0 Then Exit Sub
                Else
                    For Each row As DataRow In _mainDatabase.Tables("Providers").Select("name='" & name & "'")
                        row.Delete()
                    Next
                End If

                ' AddProviders builds the row and may also write the provider's help page.
                AddProviders(name, version, _mainDatabase.Tables("Providers"))
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' force is not used; AddStandardAbout adds only topics missing from About.
        ''' </summary>
        Friend Shared Sub UpdateStandardAbout(ByVal force As Boolean)
            AddStandardAbout(_mainDatabase.Tables("About"))
        End Sub
        ''' <summary>
        ''' Takes name, version and assembly name joined by tabs, as GetRegisteredSnapins produces.
        ''' Snap-ins outside the microsoft.powershell and microsoft.wsman families are first added
        ''' to runspaceConfigurationHelp; if that throws, the method returns with the tables
        ''' untouched. A snap-in is skipped only when a Snapins row matches name, version, assembly
        ''' and the current appVersion; otherwise its old Snapins, Cmdlets, CmdletParameters and
        ''' About rows are deleted and rebuilt.
        ''' </summary>
        Friend Shared Sub UpdateCmdletsForSnapin(ByVal name As String, ByVal force As Boolean)
            Dim cols() As String = name.Split(Chr(9))
            name = cols(0)
            Dim full As String = cols(2)
            Dim version As String = cols(1)

            Try
                ' Tests are on the lower-cased name, so Microsoft.PowerShell.Core counts as built
                ' in whatever its casing.
                If name.ToLower.StartsWith("microsoft.powershell") = False AndAlso name.ToLower.StartsWith("microsoft.wsman") = False Then
                    Dim pssie As New System.Management.Automation.Runspaces.PSSnapInException
                    Try
                        ' pssie receives any warning the call reports; it is not read afterwards.
                        runspaceConfigurationHelp.AddPSSnapIn(name, pssie)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        Exit Sub
                    End Try
                End If

                If force = False Then

                    Dim dr As DataRow() = _mainDatabase.Tables("Snapins").Select("name='" & name & "' and Version='" & version & "' and Assembly='" & full & "' and AppVersion=" & appVersion)
                    If langConflict AndAlso name.ToLower.StartsWith("microsoft.powershell") Then
                        langConflict = False
                    End If
                    ' Stale data is removed only when some row exists for the name; the delete
                    ' cascades from each cmdlet to the CmdletParameters rows sharing its GUID,
                    ' then to About rows whose SnapIn equals the name.
                    If dr.Length = 0 AndAlso _mainDatabase.Tables("Snapins").Select("name='" & name & "'").Length > 0 Then
                        For Each row As DataRow In _mainDatabase.Tables("Snapins").Select("name='" & name & "'")
                            row.Delete()
                        Next
                        For Each crow As DataRow In _mainDatabase.Tables("Cmdlets").Select("SnapIn='" & name & "'")
                            For Each row As DataRow In _mainDatabase.Tables("CmdletParameters").Select("GUID='" & crow("GUID") & "'")
                                row.Delete()
                            Next
                            crow.Delete()
                        Next
                        For Each row As DataRow In _mainDatabase.Tables("About").Select("SnapIn='" & name & "'")
                            row.Delete()
                        Next
                    End If
                    ' An exact match means the stored data is current for this appVersion.
                    If dr.Length > 0 Then
                        Exit Sub
                    End If
                Else
                    ' force takes the same delete path without comparing versions.
                    For Each row As DataRow In _mainDatabase.Tables("Snapins").Select("name='" & name & "'")
                        row.Delete()
                    Next
                    For Each crow As DataRow In _mainDatabase.Tables("Cmdlets").Select("SnapIn='" & name & "'")
                        For Each row As DataRow In _mainDatabase.Tables("CmdletParameters").Select("GUID='" & crow("GUID") & "'")
                            row.Delete()
                        Next
                        crow.Delete()

                    Next
                    For Each row As DataRow In _mainDatabase.Tables("About").Select("SnapIn='" & name & "'")
                        row.Delete()
                    Next
                End If

                ' Rows go in this order: cmdlets with their parameters first, then the Snapins
                ' record. AddCmdletsForSnapin has no outer Try, so an exception from it reaches
                ' the Catch below, no Snapins row is written, and the next run rescans.
                AddCmdletsForSnapin(name, _mainDatabase.Tables("Cmdlets"), _mainDatabase.Tables("About"))
                Dim row2 As DataRow
                ' The table is looked up as snapins; DataTableCollection ignores case when only
                ' one table has the name, so this is the Snapins table.
                row2 = _mainDatabase.Tables("snapins").NewRow
                row2("name") = name
                row2("Assembly") = full
                row2("Version") = version
                row2("AppVersion") = appVersion
                _mainDatabase.Tables("snapins").Rows.Add(row2)


            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' Takes name and version joined by a tab. import-module runs on runspaceHelp before any
        ''' check, loading the module for the get-command call in AddCmdletsForModule; its result is
        ''' not used. Without force, a Modules row matching name, version and appVersion skips the
        ''' rescan; otherwise the module's Modules, ModuleCommands and linked CmdletParameters rows
        ''' are deleted and rebuilt. About rows are not deleted here.
        ''' </summary>
        Friend Shared Sub UpdateCmdletsForModule(ByVal name As String, ByVal force As Boolean)
            If _isExiting Then Exit Sub
            Dim cols() As String = name.Split(Chr(9))
            name = cols(0)
            Dim version As String = cols(1)
            Try
                If _isExiting Then Exit Sub
                Dim result As System.Collections.ObjectModel.Collection(Of PSObject) = InvokeCommand("import-module", "Name", name)

                If force = False Then

                    Dim dr As DataRow() = _mainDatabase.Tables("Modules").Select("name='" & name & "' and Version='" & version & "' and AppVersion=" & appVersion)
                    ' Deleting by name is harmless when no row exists, so no separate existence
                    ' test is needed as in the snap-in path.
                    If dr.Length = 0 Then
                        For Each row As DataRow In _mainDatabase.Tables("Modules").Select("name='" & name & "'")
                            row.Delete()
                        Next
                        For Each crow As DataRow In _mainDatabase.Tables("ModuleCommands").Select("Module='" & name & "'")
                            For Each row As DataRow In _mainDatabase.Tables("CmdletParameters").Select("GUID='" & crow("GUID") & "'")
                                row.Delete()
                            Next
                            crow.Delete()
                        Next
                    End If
                    If dr.Length > 0 Then Exit Sub
                Else
                    For Each row As DataRow In _mainDatabase.Tables("Modules").Select("name='" & name & "'")
                        row.Delete()
                    Next
                    For Each crow As DataRow In _mainDatabase.Tables("ModuleCommands").Select("Module='" & name & "'")
                        For Each row As DataRow In _mainDatabase.Tables("CmdletParameters").Select("GUID='" & crow("GUID") & "'")
                            row.Delete()
                        Next
                        crow.Delete()
                    Next
                End If

                ' The About table is passed because AddCmdletsForModule also refreshes the about_
                ' topic list.
                AddCmdletsForModule(name, _mainDatabase.Tables("ModuleCommands"), _mainDatabase.Tables("About"))
                Dim row2 As DataRow
                row2 = _mainDatabase.Tables("modules").NewRow
                row2("name") = name
                row2("Version") = version
                row2("AppVersion") = appVersion
                _mainDatabase.Tables("modules").Rows.Add(row2)


            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the stored synopsis for a command by name: commands that report a Module are
        ''' searched in ModuleCommands, others in Cmdlets. Select compares case-insensitively by
        ''' default, and the first matching row wins when several modules export the same name.
        ''' Returns Nothing when no row exists.
        ''' </summary>
        Friend Shared Function GetDescriptionForCmdlet(ByVal cmdinfo As CommandInfo) As String
            Dim drs As DataRow()
            If cmdinfo.Module IsNot Nothing Then
                drs = _mainDatabase.Tables("ModuleCommands").Select("name='" & cmdinfo.Name & "'")
                If drs.Length > 0 Then
                    Return drs(0)("description").ToString
                Else
                    Return Nothing
                End If
            Else
                drs = _mainDatabase.Tables("Cmdlets").Select("name='" & cmdinfo.Name & "'")
                If drs.Length > 0 Then
                    Return drs(0)("description").ToString
                Else
                    Return Nothing
                End If
            End If
        End Function
        ''' <summary>
        ''' Runs get-psprovider and returns one tab-joined entry per provider: name, description and
        ''' the owning snap-in's version, or 0.0 when the provider reports no snap-in. Returns an
        ''' empty array when _isExiting is already set, but Nothing when it becomes set between the
        ''' two checks; errors are logged and the entries collected so far are returned.
        ''' </summary>
        Friend Shared Function GetRegisteredProviders() As String()
            Dim retval As New List(Of String)
            If _isExiting Then Return retval.ToArray
            Try
                Dim result As System.Collections.ObjectModel.Collection(Of PSObject)
                Dim pscommand As String = "get-psprovider"
                If _isExiting Then Exit Function
                ' get-psprovider runs in runspaceHelp, so only providers available there are
                ' listed.
                result = runspaceHelp.CreatePipeline(pscommand).Invoke
                If result.Count <> 0 Then
                    For Each mi As PSObject In result
                        Dim provider As ProviderInfo = TryCast(mi.BaseObject, ProviderInfo)

                        ' Add the value for the provider
                        If provider.PSSnapIn Is Nothing Then
                            retval.Add(provider.Name + Chr(9) + provider.Description + Chr(9) + "0.0")
                        Else
                            retval.Add(provider.Name + Chr(9) + provider.Description + Chr(9) + provider.PSSnapIn.Version.ToString)
                        End If

                    Next
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
            Return retval.ToArray
        End Function
        ''' <summary>
        ''' Returns tab-joined name, version and assembly name for registered snap-ins and then for
        ''' snap-ins loaded in runspaceHelp; the two lists are concatenated without removing
        ''' duplicates. Returns Nothing if _isExiting is set at either check, even after entries
        ''' were collected.
        ''' </summary>
        Friend Shared Function GetRegisteredSnapins() As String()
            Dim retval As New List(Of String)
            Try
                Dim result As System.Collections.ObjectModel.Collection(Of PSObject)
                Dim pscommand As String = "get-pssnapin -registered"
                If _isExiting Then Exit Function
                result = runspaceHelp.CreatePipeline(pscommand).Invoke
                If result.Count <> 0 Then
                    For Each mi As PSObject In result
                        Dim snapin As PSSnapInInfo = TryCast(mi.BaseObject, PSSnapInInfo)
                        retval.Add(snapin.Name + Chr(9) + snapin.Version.ToString + Chr(9) + snapin.AssemblyName)
                    Next
                End If
                pscommand = "get-pssnapin"
                If _isExiting Then Exit Function
                result = runspaceHelp.CreatePipeline(pscommand).Invoke
                If result.Count <> 0 Then
                    For Each mi As PSObject In result
                        Dim snapin As PSSnapInInfo = TryCast(mi.BaseObject, PSSnapInInfo)
                        retval.Add(snapin.Name + Chr(9) + snapin.Version.ToString + Chr(9) + snapin.AssemblyName)
                    Next
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
            Return retval.ToArray
        End Function
        ''' <summary>
        ''' Returns name and version, tab-joined, for each module get-module -ListAvailable reports,
        ''' which includes installed modules that are not imported. Returns Nothing if _isExiting is
        ''' set.
        ''' </summary>
        Friend Shared Function GetRegisteredModules() As String()
            Dim retval As New List(Of String)
            Try
                Dim result As System.Collections.ObjectModel.Collection(Of PSObject)
                Dim pscommand As String = "get-module -ListAvailable"
                If _isExiting Then Exit Function
                result = runspaceHelp.CreatePipeline(pscommand).Invoke
                If result.Count <> 0 Then
                    For Each mi As PSObject In result
                        Dim module_ As PSModuleInfo = CType(mi.BaseObject, PSModuleInfo)
                        Try
                            ' PrivateData is read late-bound. A module is left out only when its
                            ' ImplicitRemoting entry equals True; a missing entry compares as
                            ' False and the module is kept, and when the lookup throws, for
                            ' example because PrivateData is Nothing, the Catch keeps the module
                            ' as well.
                            If Not module_.PrivateData("ImplicitRemoting") = True Then
                                retval.Add(module_.Name + Chr(9) + module_.Version.ToString)
                            End If
                        Catch ex As Exception
                            retval.Add(module_.Name + Chr(9) + module_.Version.ToString)
                        End Try

                    Next
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
            Return retval.ToArray
        End Function

        ''' <summary>
        ''' Returns the classes of one WMI namespace as name, Chr(254), description strings. The
        ''' first call for a namespace in this process scans WMI unless the Update table already
        ''' lists it or _failed holds it, then builds the array from Classes and memoizes it in
        ''' __WMIClasses. While another WMI lookup holds _busy it returns Nothing at once. force is
        ''' not read.
        ''' </summary>
        Friend Shared Function GetWMIClassesAsString(ByVal ns As String, ByVal force As Boolean) As String()
            If __WMIClasses.ContainsKey(ns.ToLower) Then Return __WMIClasses(ns.ToLower)
            ' _busy is set before the scan and cleared only at the end, after the memo entry is
            ' stored.
            If _busy Then Return Nothing
            _busy = True
            Dim result As New List(Of String)
            ' The Update filter uses ns as given while Classes stores it lower-cased; Select
            ' compares case-insensitively by default, so both find the same namespace.
            If _wmiDatabase.Tables("Update").Select("name='" + ns + "'").Length = 0 Then
                If Not _failed.ContainsKey(ns) Then
                    Dim table As DataTable = _wmiDatabase.Tables("Classes")
                    ' EnumerateDeep asks for a recursive enumeration, and UseAmendedQualifiers
                    ' returns the localized qualifiers, where the Description text lives.
                    Dim opt As New System.Management.EnumerationOptions
                    With opt
                        .EnumerateDeep = True
                        .UseAmendedQualifiers = True
                    End With
                    ' LDAP directory namespaces get no class rows but still receive an Update row
                    ' below, so they are not scanned again.
                    If ns.ToLower.StartsWith("root\directory\ldap") Then
                    Else
                        _mainapp.ShowProgressPanel("Analyzing WMI Namespace: " + ns, True)

                        ' A WQL query on meta_class returns class definitions rather than
                        ' instances, one ManagementClass per class.
                        Using Searcher As New System.Management.ManagementObjectSearcher(New ManagementScope(ns), New System.Management.WqlObjectQuery("select * from meta_class"), opt)
                        Try
                            For Each mcl As System.Management.ManagementClass In Searcher.Get
                                Dim name As String = mcl.ClassPath.ClassName
                                Dim dr As DataRow
                                Dim isAssoziation As Boolean = False
                                Dim hasDescription As Boolean = False
                                ' Qualifiers are read before the name filter below; only the
                                ' association and description qualifiers affect the row.
                                If mcl.Qualifiers.Count > 0 Then
                                    For Each qd As System.Management.QualifierData In mcl.Qualifiers
                                        Select Case qd.Name.ToLower
                                            Case "association"
                                                isAssoziation = True
                                            Case "description"
                                                hasDescription = True
                                            Case Else
                                        End Select
                                    Next
                                End If
                                ' Names starting with a double underscore are WMI system classes;
                                ' both prefixes are tested case-sensitively.
                                If name.StartsWith("__") OrElse name.StartsWith("ms_") Then Continue For
                                Dim sep As String = ""
                                ' Association classes get no row of their own.
                                If Not isAssoziation Then
                                    dr = table.NewRow
                                    dr("Name") = name
                                    dr("Namespace") = ns.ToLower
                                    Dim _desc As String = ""
                                    If hasDescription Then
                                        ' The qualifier text is HTML-encoded before it goes inside
                                        ' the span, since the stored description is HTML.
                                        _desc = "<span style=""color: green;"">" & HttpUtility.HtmlEncode(mcl.Qualifiers("Description").Value) & "</span>"
                                    End If
                                    ' x holds the class names already linked under See also; the
                                    ' derivation and subclass loops below skip those names too, so
                                    ' a class is linked once in the description.
                                    Dim x As New Dictionary(Of String, Boolean)
                                    Try
                                        ' Worked example: related classes A, B and A again give <a
                                        ' href="wmi:A">A</a>, <a href="wmi:B">B</a>. Errors from
                                        ' GetRelatedClasses are swallowed and leave the
                                        ' description as built so far.
                                        If mcl.GetRelatedClasses.Count > 0 Then
                                            _desc += "<br/><b>See also:</b><br/>"
                                            For Each rcl As System.Management.ManagementBaseObject In mcl.GetRelatedClasses
                                                Dim cln As String = rcl.ClassPath.ClassName
                                                If Not x.ContainsKey(cln) Then
                                                    _desc += sep & "<a href=""wmi:" & cln & """>" & cln & "</a>"
                                                    sep = ", "
                                                    x.Add(cln, True)
                                                End If
                                            Next
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' Reset so the ancestor list starts without a leading
                                    ' separator.
                                    sep = ""
                                    Dim adesc As String = ""
                                    Dim hasDerivat As Boolean = False
                                    Try
                                        ' ManagementClass.Derivation lists the ancestors starting
                                        ' with the direct parent and going up. Worked example,
                                        ' assuming no related classes: class B derives from A and
                                        ' has one subclass C. adesc becomes "B &lt; <a
                                        ' href="wmi:A">A</a>" and desc becomes "<a
                                        ' href="wmi:C">C</a> &lt; ", so the stored text reads "C <
                                        ' B < A", with the ancestor and subclass names as links.
                                        If mcl.Derivation.Count > 0 Then
                                            hasDerivat = True
                                            For Each cln As String In mcl.Derivation
                                                If Not x.ContainsKey(cln) Then
                                                    adesc += sep & "<a href=""wmi:" & cln & """>" & cln & "</a>"
                                                    sep = " &lt; "
                                                End If
                                            Next
                                        End If
                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                    End Try
                                    ' When no ancestor was added, sep is still empty and adesc is
                                    ' just the class name.
                                    adesc = name + sep + adesc
                                    Dim desc As String = ""
                                    Try
                                        If mcl.GetSubclasses.Count > 0 Then
                                            hasDerivat = True
                                            ' Each subclass is put in front of the ones already
                                            ' collected, so the last subclass returned ends up
                                            ' leftmost. sep is carried over from the derivation
                                            ' loop, so the first subclass is followed by " &lt; "
                                            ' when the class has ancestors.
                                            For Each rcl As System.Management.ManagementBaseObject In mcl.GetSubclasses
                                                Dim cln As String = rcl.ClassPath.ClassName
                                                If Not x.ContainsKey(cln) Then
                                                    desc = "<a href=""wmi:" & cln & """>" & cln & "</a>" & sep & desc
                                                    sep = " &lt; "
                                                End If
                                            Next
                                        End If
                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                    End Try
                                    ' hasDerivat is set when Derivation or GetSubclasses returned
                                    ' entries, even if x filtered all of them out, in which case
                                    ' the section shows only the class name.
                                    If hasDerivat Then
                                        _desc += "<br/><b>Inheritance:</b><br/>" + desc + adesc
                                    End If
                                    dr("Description") = _desc
                                    table.Rows.Add(dr)
                                End If
                            Next
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                        End Using
                    End If
                    ' The namespace is recorded as scanned even when the scan logged errors or is
                    ' an LDAP namespace, so later calls, and later sessions after a save, read
                    ' Classes instead of querying WMI.
                    Dim row2 As DataRow
                    row2 = _wmiDatabase.Tables("Update").NewRow
                    row2("Name") = ns
                    _wmiDatabase.Tables("Update").Rows.Add(row2)
                End If
            End If
            ' Reads both the rows added just now and rows loaded from wmi.bin in earlier sessions.
            For Each row As DataRow In _wmiDatabase.Tables("Classes").Select("namespace='" + ns + "'")
                ' Chr(254) separates name and HTML description, so callers split on that
                ' character.
                result.Add(row("Name") & Chr(254) & row("Description"))
            Next
            ' Memoized under the lower-cased name; the check at the top means the key is new here.
            __WMIClasses.Add(ns.ToLower, result.ToArray)
            _busy = False
            Return __WMIClasses(ns.ToLower)
        End Function
        Private Shared Sub GetWMIClasses(ByVal ns As String, ByRef _ds As DataTable)
        End Sub
        ''' <summary>
        ''' Returns each namespace path in the Namespaces table. When the table is empty, as on a
        ''' first run without wmi.bin, it walks WMI from root through GetNamespaces and saves the
        ''' WMI set with force so the walk is not repeated in later sessions. The array is memoized;
        ''' Nothing is returned while _busy is set or after an error, and then nothing is memoized,
        ''' so the next call tries again.
        ''' </summary>
        Friend Shared Function GetWMINamespaceAsString() As String()
            If __WMINamespaces IsNot Nothing Then Return __WMINamespaces
            If _busy Then Return Nothing
            _busy = True

            Dim table As DataTable

            Try
                table = _wmiDatabase.Tables("Namespaces")
                If table.Rows.Count = 0 Then
                    GetNamespaces("root", _wmiDatabase)
                    SaveWMIDatabase(True)
                End If
                Dim lst As New List(Of String)
                For Each row As DataRow In _wmiDatabase.Tables("Namespaces").Select
                    lst.Add(CStr(row("Name")))
                Next
                __WMINamespaces = lst.ToArray
                _busy = False
                Return __WMINamespaces

            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                _busy = False
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Depth-first walk: for each child under name it adds the path name\child to Namespaces
        ''' and recurses before the next child. For root with children cimv2 and default, root\cimv2
        ''' and its whole subtree come before root\default, and root itself gets no row. If
        ''' enumerating a namespace throws, the name goes into _failed, its remaining children are
        ''' not visited, and rows already added stay.
        ''' </summary>
        Private Shared Sub GetNamespaces(ByVal name As String, ByRef _ds As DataSet)

            Dim mgo As System.Management.ManagementClass = Nothing
            Dim opt As New System.Management.ObjectGetOptions
            With opt
                ' One-second timeout for getting the __namespace class; amended qualifiers are not
                ' requested, as only the Name property of each instance is read.
                .Timeout = New System.TimeSpan(0, 0, 1)
                .UseAmendedQualifiers = False
            End With
            _mainapp.ShowProgressPanel("Searching WMI Namespace " + name + "...", True)
            mgo = New System.Management.ManagementClass(New ManagementScope(name), New ManagementPath("__namespace"), opt)
            Try
                ' Each instance of __namespace inside a namespace names one direct child
                ' namespace.
                For Each inst As System.Management.ManagementObject In mgo.GetInstances
                    Dim n As String = inst.Item("Name").ToString

                    ' Children whose names start with ms_ in any case are skipped together with
                    ' their subtrees.
                    If n.ToLower.StartsWith("ms_") Then Continue For
                    Dim fullname As String = name + "\" + n
                    Dim dr = _ds.Tables("Namespaces").NewRow
                    dr("Name") = fullname
                    _ds.Tables("Namespaces").Rows.Add(dr)
                    GetNamespaces(fullname, _ds)
                Next
            Catch
                _failed.Add(name, True)
            End Try

        End Sub

        ''' <summary>
        ''' Adds one Providers row with name, version and, when get-help -Full finds help, the
        ''' Synopsis text from ExpansionFactory.GetString; the row is added even without help. It
        ''' then asks HelpPageGenerator to write &lt;name&gt;.htm into _manpagesfolder when that
        ''' page does not exist yet, so a page is generated once and not refreshed here.
        ''' </summary>
        Private Shared Sub AddProviders(ByVal name As String, ByVal version As String, ByRef table As DataTable)
            Try
                Dim dr As DataRow
                dr = table.NewRow
                dr("name") = name
                dr("Version") = version

                Dim result As System.Collections.ObjectModel.Collection(Of PSObject)
                ' Returning here leaves no Providers row for this name, including after
                ' UpdateProviders deleted the old one.
                If _isExiting Then Exit Sub
                result = InvokeCommand("get-help", "Name", name, "Full")
                If result.Count > 0 Then
                    Dim help As PSObject = result(0)

                    Try
                        dr("Description") = ExpansionFactory.GetString(help, "Synopsis")
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                End If
                table.Rows.Add(dr)

                If File.Exists(Path.Combine(_manpagesfolder, name + ".htm")) = False Then
                    HelpPageGenerator.CreateProviderHelpFile(name, Path.Combine(_manpagesfolder, name + ".htm"), runspaceHelp, True)
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Runs get-help about_* and adds a row with Snapin about for each returned topic name not
        ''' already in the table, showing progress for each addition. Existing rows are never
        ''' changed or removed here.
        ''' </summary>
        Private Shared Sub AddStandardAbout(ByRef abouttable As DataTable)
            Dim psabouts As String = ""
            Try
                psabouts = "get-help about_*"
                If _isExiting Then Exit Sub
                Dim psabout As System.Collections.ObjectModel.Collection(Of PSObject) = runspaceHelp.CreatePipeline(psabouts).Invoke
                If psabout IsNot Nothing Then
                    Dim helpitem As PSObject
                    For Each helpitem In psabout

                        Dim name As String = ""
                        Try
                            ' If reading the name property throws, the error is logged and the
                            ' loop continues with name as initialized.
                            name = CStr(CType(helpitem.Properties("name"), PSPropertyInfo).Value)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                        ' The topic is added only when no About row has this name yet, so repeated
                        ' scans do not grow the table.
                        If abouttable.Select("Name='" + name + "'").Length = 0 Then
                            _mainapp.ShowProgressPanel("Analyzing Concept: " + name, True)
                            Dim ar As DataRow = abouttable.NewRow
                            ar("name") = name
                            ar("Snapin") = "about"
                            abouttable.Rows.Add(ar)
                        End If
                    Next
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' First refreshes the about_ topic list as AddStandardAbout does, without progress
        ''' messages. Then, for each CmdletInfo from get-command -PSSnapin, it adds parameter rows
        ''' under a new GUID and finally the command row. Parameters named in get-help -Full come
        ''' first; other parameters from the cmdlet's parameter sets follow with a fixed text or
        ''' their type name. There is no outer Try, so exceptions reach UpdateCmdletsForSnapin.
        ''' </summary>
        Private Shared Sub AddCmdletsForSnapin(ByVal name As String, ByRef table As DataTable, ByRef abouttable As DataTable)
            Dim psabouts As String = ""
            If _isExiting Then Exit Sub
            psabouts = "get-help about_*"
            If _isExiting Then Exit Sub
            Dim psabout As System.Collections.ObjectModel.Collection(Of PSObject) = runspaceHelp.CreatePipeline(psabouts).Invoke
            If psabout IsNot Nothing Then
                For Each helpitem In psabout
                    Dim r As DataRow
                    Dim aboutName As String = ""
                    Try
                        aboutName = CStr(CType(helpitem.Properties("name"), PSPropertyInfo).Value)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                    ' Same duplicate test as AddStandardAbout, so refreshing topics per snap-in
                    ' adds only names not seen before.
                    If abouttable.Select("Name='" + aboutName + "'").Length = 0 Then
                        r = abouttable.NewRow
                        r("name") = aboutName
                        r("Snapin") = "about"
                        abouttable.Rows.Add(r)
                    End If

                Next

            End If
            If _isExiting Then Exit Sub
            ' psabout is reused to hold the command list; an empty result ends the method after
            ' the topic refresh.
            psabout = InvokeCommand("get-command", "PSSnapin", name)
            If psabout.Count = 0 Then Exit Sub
            Dim tbl2 As DataTable = _mainDatabase.Tables("CmdletParameters")
            For Each mi As PSObject In psabout
                ' TryCast leaves Nothing for commands that are not cmdlets, and those are skipped.
                Dim cmdl As CmdletInfo = TryCast(mi.BaseObject, CmdletInfo)
                If cmdl IsNot Nothing Then
                    Dim dr As DataRow
                    dr = table.NewRow
                    dr("name") = cmdl.Name
                    dr("Definition") = cmdl.Definition
                    dr("Snapin") = name
                    ' A fresh GUID per command links the command row and its parameter rows; it
                    ' changes on every rescan.
                    Dim guid As String = System.Guid.NewGuid.ToString
                    dr("guid") = guid
                    Dim pss As System.Collections.ObjectModel.ReadOnlyCollection(Of CommandParameterSetInfo) = cmdl.ParameterSets

                    Dim result2 As System.Collections.ObjectModel.Collection(Of PSObject)
                    If _isExiting Then Exit Sub
                    ' One get-help -Full call per cmdlet; its first result supplies the synopsis
                    ' and the help parameter list.
                    result2 = InvokeCommand("get-help", "Name", cmdl.Name, "Full")
                    ' x holds lower-cased parameter names already written for this command, so
                    ' each name gets one row whether it came from help or from the parameter sets.
                    Dim x As New Dictionary(Of String, Boolean)
                    If result2.Count > 0 Then
                        Dim help As PSObject = result2(0)

                        Try
                            ' If GetString throws, the row keeps no description and the scan
                            ' continues.
                            dr("Description") = ExpansionFactory.GetString(help, "Synopsis")
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try

                        If help.Properties("parameters") IsNot Nothing Then
                            Dim hp As PSObject = TryCast(CType(help.Properties("parameters"), PSPropertyInfo).Value, PSObject)
                            If hp IsNot Nothing AndAlso hp.Properties("parameter") IsNot Nothing Then
                                Try
                                    ' Eroflist is Nothing when the value is not a generic
                                    ' ICollection(Of PSObject). On PowerShell 1 or 2 that value is
                                    ' then treated as one parameter object, on later versions it
                                    ' is enumerated; when it is such a collection, it is
                                    ' enumerated directly.
                                    Dim Eroflist As System.Collections.ICollection = TryCast(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.Generic.ICollection(Of PSObject))

                                    If Eroflist Is Nothing Then
                                        If PSVersion.Major < 3 Then
                                            Dim cp0 As ParseCmdletParameter = ExpansionFactory.GetParameter(CType(CType(hp.Properties("Parameter"), PSPropertyInfo).Value, PSObject))
                                            If Not x.ContainsKey(cp0.Name.ToLower) Then
                                                Dim ar As DataRow = tbl2.NewRow
                                                ar("Name") = cp0.Name
                                                x.Add(cp0.Name.ToLower, True)
                                                ' This single-object branch stores the description
                                                ' text as is, while the enumerating branches
                                                ' HTML-encode it.
                                                ar("Description") = ExpansionFactory.Collection2String(cp0.Description)
                                                ar("GUID") = guid
                                                tbl2.Rows.Add(ar)
                                            End If
                                        Else
                                            For Each pa2 As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                                Dim cp2 As ParseCmdletParameter = ExpansionFactory.GetParameter(pa2)
                                                If Not x.ContainsKey(cp2.Name.ToLower) Then
                                                    Dim ar As DataRow = tbl2.NewRow
                                                    ar("Name") = cp2.Name
                                                    x.Add(cp2.Name.ToLower, True)
                                                    Dim desc As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp2.Description))
                                                    ar("Description") = desc
                                                    ar("GUID") = guid
                                                    tbl2.Rows.Add(ar)

                                                End If
                                            Next
                                        End If
                                    Else
                                        ' Each help parameter is reduced through
                                        ' ExpansionFactory.GetParameter to a name and description.
                                        For Each pa As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                            Dim cp As ParseCmdletParameter = ExpansionFactory.GetParameter(pa)
                                            If Not x.ContainsKey(cp.Name.ToLower) Then
                                                Dim ar As DataRow = tbl2.NewRow
                                                ar("Name") = cp.Name
                                                x.Add(cp.Name.ToLower, True)
                                                Dim desc As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp.Description))
                                                ar("Description") = desc
                                                ar("GUID") = guid
                                                tbl2.Rows.Add(ar)

                                            End If
                                        Next
                                    End If
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                End Try

                            End If
                        End If
                        ' Only reached when get-help returned something, so a cmdlet without help
                        ' gets a command row but no parameter rows. A parameter shared by several
                        ' sets, such as Path, is written once because x already holds its name.
                        For Each ps As CommandParameterSetInfo In pss
                            For Each par As CommandParameterInfo In ps.Parameters
                                If Not x.ContainsKey(par.Name.ToLower) Then
                                    Dim ar As DataRow = tbl2.NewRow
                                    ar("Name") = par.Name
                                    ' Common parameters get a fixed English description, and
                                    ' recurse has its own wording for get-wmiobject.
                                    Select Case par.Name.ToLower
                                        Case "verbose"
                                            ar("Description") = "Displays detailed information about the operation performed by the command. This information resembles the information in a trace or in a transaction log. This parameter works only when the command generates a verbose message. For example, this parameter works when a command contains the Write-Verbose cmdlet."
                                        Case "debug"
                                            ar("Description") = "Displays programmer-level detail about the operation performed by the command. This parameter works only when the command generates a debugging message. For example, this parameter works when a command contains the Write-Debug cmdlet."
                                        Case "warningaction"
                                            ar("Description") = "Determines how the cmdlet responds to a warning from the command. ""Continue"" is the default value. This parameter works only when the command generates a warning message. For example, this parameter works when a command contains the Write-Warning cmdlet."
                                        Case "warningvariable"
                                            ar("Description") = "Stores warnings about the command in the specified variable. To append the warnings to the variable content, instead of replacing any warnings that might already be stored there, type a plus sign (+) before the variable name."
                                        Case "erroraction"
                                            ar("Description") = "Determines how the cmdlet responds to a non-terminating error from the command. This parameter works only when the command generates a debugging message. For example, this parameters works when a command contains the Write-Error cmdlet."
                                        Case "errorvariable"
                                            ar("Description") = "Stores error messages about the command in the specified variable and in the $Error automatic variable. For more information, type the following command: get-help about_automatic_variables. By default, new error messages overwrite error messages that are already stored in the variable. To append the error message to the variable content, type  a plus sign (+) before the variable name."
                                        Case "outvariable"
                                            ar("Description") = "Stores output objects from the command in the specified variable and displays it at the command line. To add the output to the variable, instead of replacing any output that might already be stored there, type a plus sign (+) before the variable name."
                                        Case "outbuffer"
                                            ar("Description") = "Determines the number of objects to accumulate in a buffer before any objects are sent through the pipeline. If you omit this parameter, objects are sent as they are generated. This resource management parameter is designed for advanced users. When you use this parameter, Windows PowerShell does not call the next cmdlet in the pipeline until the number of objects generated equals OutBuffer + 1. Thereafter, it sends all objects as they are generated."
                                        Case "whatif"
                                            ar("Description") = "Displays a message that describes the effect of the command, instead of executing the command."
                                        Case "confirm"
                                            ar("Description") = "Prompts you for confirmation before executing the command."
                                        Case "usetransaction"
                                            ar("Description") = "This parameter includes the command in the active transaction. You can use the full parameter name or its alias, UseTx. The parameter can only be used when the session contains an active transaction. If you enter a command with the UseTransaction parameter when there is no active transaction, the command fails."
                                        Case "asjob"
                                            ar("Description") = "When using the AsJob parameter, the command returns the same type of job object that Start-Job returns. You can save the job object in a variable or use a Get-Job command to get the job."
                                        Case "throttlelimit"
                                            ar("Description") = "Specifies the maximum number of concurrent connections that can be established to run this command. If you omit this parameter or enter a value of 0, the default value, 32, is used. The throttle limit applies only to the current command, not to the session or to the computer."
                                        Case "recurse"
                                            If cmdl.Name.ToLower = "get-wmiobject" Then
                                                ar("Description") = "In combination with the list parameter, recurse lists recursively all wmi classes in the specified namespace and child namespaces. You can specify the start namespace with the -namespace parameter, or else root\cimv2 is used."
                                            Else
                                                ar("Description") = "Recursively includes all child elements."
                                            End If
                                        Case Else
                                            ' Any other parameter is described by its .NET type
                                            ' name, e.g. String for a string parameter or String[]
                                            ' for a string array.
                                            ar("Description") = par.ParameterType.Name
                                    End Select
                                    ar("GUID") = guid
                                    tbl2.Rows.Add(ar)
                                    x.Add(par.Name.ToLower, True)
                                End If

                            Next
                        Next
                    End If
                    ' The command row goes in after its parameters, also when get-help returned
                    ' nothing.
                    table.Rows.Add(dr)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same steps as AddCmdletsForSnapin for get-command -Module, with command rows written to
        ''' ModuleCommands. Cmdlets and functions are told apart by the type name of the base
        ''' object, and other command kinds get no row; y tracks parameter names per command. An
        ''' exception in the cmdlet branch that escapes its inner Try blocks ends the whole loop,
        ''' while each function has its own Try and only that function is skipped.
        ''' </summary>
        Private Shared Sub AddCmdletsForModule(ByVal name As String, ByRef table As DataTable, ByRef abouttable As DataTable)
            Try
                Dim psabouts As String = ""
                Dim x As Dictionary(Of String, Boolean)
                x = New Dictionary(Of String, Boolean)
                psabouts = "get-help about_*"
                If _isExiting Then Exit Sub
                Dim psabout As System.Collections.ObjectModel.Collection(Of PSObject) = runspaceHelp.CreatePipeline(psabouts).Invoke
                If psabout IsNot Nothing Then
                    For Each helpitem In psabout
                        Dim r As DataRow
                        Dim name2 As String = ""
                        Try
                            name2 = CStr(CType(helpitem.Properties("name"), PSPropertyInfo).Value)
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                        If abouttable.Select("Name='" + name2 + "'").Length = 0 Then
                            r = abouttable.NewRow
                            r("name") = name2
                            r("Snapin") = "about"
                            abouttable.Rows.Add(r)
                        End If

                    Next

                End If
                If _isExiting Then Exit Sub
                ' Lists the module's exported commands; an empty result ends the method with only
                ' the about_ topics refreshed.
                psabout = InvokeCommand("get-command", "Module", name)
                If psabout.Count = 0 Then Exit Sub
                For Each mi As PSObject In psabout
                    If mi.BaseObject.GetType.Name = "CmdletInfo" Then
                        Dim cmdl As CmdletInfo = TryCast(mi.BaseObject, CmdletInfo)
                        If cmdl IsNot Nothing Then
                            Dim dr As DataRow
                            dr = table.NewRow
                            dr("name") = cmdl.Name
                            dr("Definition") = cmdl.Definition
                            ' Module replaces Snapin so UpdateCmdletsForModule can find these rows
                            ' by module name.
                            dr("Module") = name
                            Dim guid As String = System.Guid.NewGuid.ToString
                            dr("guid") = guid
                            Dim pss As System.Collections.ObjectModel.ReadOnlyCollection(Of CommandParameterSetInfo) = cmdl.ParameterSets

                            Dim result2 As System.Collections.ObjectModel.Collection(Of PSObject)
                            If _isExiting Then Exit Sub
                            result2 = InvokeCommand("get-help", "Name", cmdl.Name, "Full")
                            Dim y As New Dictionary(Of String, Boolean)
                            If result2.Count > 0 Then
                                Dim help As PSObject = result2(0)

                                Try
                                    dr("Description") = ExpansionFactory.GetString(help, "Synopsis")
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                End Try

                                ' The same CmdletParameters table the snap-in path writes to.
                                Dim table2 As DataTable = _mainDatabase.Tables("CmdletParameters")
                                If help.Properties("parameters") IsNot Nothing Then
                                    Dim hp As PSObject = TryCast(CType(help.Properties("parameters"), PSPropertyInfo).Value, PSObject)
                                    If hp IsNot Nothing AndAlso hp.Properties("parameter") IsNot Nothing Then
                                        Try
                                            Dim Eroflist As System.Collections.ICollection = TryCast(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.Generic.ICollection(Of PSObject))

                                            If Eroflist Is Nothing Then
                                                If PSVersion.Major < 3 Then
                                                    Dim cp0 As ParseCmdletParameter = ExpansionFactory.GetParameter(CType(CType(hp.Properties("Parameter"), PSPropertyInfo).Value, PSObject))
                                                    Dim ar0 As DataRow = table2.NewRow
                                                    ar0("Name") = cp0.Name
                                                    y.Add(cp0.Name.ToLower, True)
                                                    ar0("Description") = ExpansionFactory.Collection2String(cp0.Description)
                                                    ar0("GUID") = guid
                                                    table2.Rows.Add(ar0)
                                                Else
                                                    For Each pa2 As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                                        Dim cp2 As ParseCmdletParameter = ExpansionFactory.GetParameter(pa2)
                                                        Dim ar2 As DataRow = table2.NewRow
                                                        ar2("Name") = cp2.Name
                                                        y.Add(cp2.Name.ToLower, True)
                                                        Dim desc2 As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp2.Description))
                                                        ar2("Description") = desc2
                                                        ar2("GUID") = guid
                                                        table2.Rows.Add(ar2)
                                                    Next
                                                End If
                                            Else
                                                For Each pa As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                                    Dim cp As ParseCmdletParameter = ExpansionFactory.GetParameter(pa)
                                                    Dim ar As DataRow = table2.NewRow
                                                    ar("Name") = cp.Name
                                                    y.Add(cp.Name.ToLower, True)
                                                    Dim desc As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp.Description))
                                                    ar("Description") = desc
                                                    ar("GUID") = guid
                                                    table2.Rows.Add(ar)
                                                Next
                                            End If

                                        Catch ex As Exception
                                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                        End Try

                                    End If
                                End If
                                ' As in the snap-in path, parameter-set parameters are written
                                ' only when get-help returned something, and only names y does not
                                ' hold yet.
                                For Each ps As CommandParameterSetInfo In pss
                                    For Each par As CommandParameterInfo In ps.Parameters
                                        If Not y.ContainsKey(par.Name.ToLower) Then
                                            Dim ar As DataRow = table2.NewRow
                                            ar("Name") = par.Name
                                            Select Case par.Name.ToLower
                                                Case "verbose"
                                                    ar("Description") = "Displays detailed information about the operation performed by the command. This information resembles the information in a trace or in a transaction log. This parameter works only when the command generates a verbose message. For example, this parameter works when a command contains the Write-Verbose cmdlet."
                                                Case "debug"
                                                    ar("Description") = "Displays programmer-level detail about the operation performed by the command. This parameter works only when the command generates a debugging message. For example, this parameter works when a command contains the Write-Debug cmdlet."
                                                Case "warningaction"
                                                    ar("Description") = "Determines how the cmdlet responds to a warning from the command. ""Continue"" is the default value. This parameter works only when the command generates a warning message. For example, this parameter works when a command contains the Write-Warning cmdlet."
                                                Case "warningvariable"
                                                    ar("Description") = "Stores warnings about the command in the specified variable. To append the warnings to the variable content, instead of replacing any warnings that might already be stored there, type a plus sign (+) before the variable name."
                                                Case "erroraction"
                                                    ar("Description") = "Determines how the cmdlet responds to a non-terminating error from the command. This parameter works only when the command generates a debugging message. For example, this parameters works when a command contains the Write-Error cmdlet."
                                                Case "errorvariable"
                                                    ar("Description") = "Stores error messages about the command in the specified variable and in the $Error automatic variable. For more information, type the following command: get-help about_automatic_variables. By default, new error messages overwrite error messages that are already stored in the variable. To append the error message to the variable content, type  a plus sign (+) before the variable name."
                                                Case "outvariable"
                                                    ar("Description") = "Stores output objects from the command in the specified variable and displays it at the command line. To add the output to the variable, instead of replacing any output that might already be stored there, type a plus sign (+) before the variable name."
                                                Case "outbuffer"
                                                    ar("Description") = "Determines the number of objects to accumulate in a buffer before any objects are sent through the pipeline. If you omit this parameter, objects are sent as they are generated. This resource management parameter is designed for advanced users. When you use this parameter, Windows PowerShell does not call the next cmdlet in the pipeline until the number of objects generated equals OutBuffer + 1. Thereafter, it sends all objects as they are generated."
                                                Case "whatif"
                                                    ar("Description") = "Displays a message that describes the effect of the command, instead of executing the command."
                                                Case "confirm"
                                                    ar("Description") = "Prompts you for confirmation before executing the command."
                                                Case "usetransaction"
                                                    ar("Description") = "This parameter includes the command in the active transaction. You can use the full parameter name or its alias, UseTx. The parameter can only be used when the session contains an active transaction. If you enter a command with the UseTransaction parameter when there is no active transaction, the command fails."
                                                Case "asjob"
                                                    ar("Description") = "When using the AsJob parameter, the command returns the same type of job object that Start-Job returns. You can save the job object in a variable or use a Get-Job command to get the job."
                                                Case "throttlelimit"
                                                    ar("Description") = "Specifies the maximum number of concurrent connections that can be established to run this command. If you omit this parameter or enter a value of 0, the default value, 32, is used. The throttle limit applies only to the current command, not to the session or to the computer."
                                                Case "recurse"
                                                    If cmdl.Name.ToLower = "get-wmiobject" Then
                                                        ar("Description") = "In combination with the list parameter, recurse lists recursively all wmi classes in the specified namespace and child namespaces. You can specify the start namespace with the -namespace parameter, or else root\cimv2 is used."
                                                    Else
                                                        ar("Description") = "Recursively includes all child elements."
                                                    End If
                                                Case Else
                                                    ar("Description") = par.ParameterType.Name
                                            End Select
                                            ar("GUID") = guid
                                            table2.Rows.Add(ar)
                                            y.Add(par.Name.ToLower, True)
                                        End If

                                    Next
                                Next
                            End If
                            table.Rows.Add(dr)
                        End If
                    ElseIf mi.BaseObject.GetType.Name = "FunctionInfo" Then
                        Try
                            Dim cmdl As FunctionInfo = CType(mi.BaseObject, FunctionInfo)
                            If cmdl IsNot Nothing Then
                                ' The SQLSERVER: function of the SQLPS module gets no row; both
                                ' names are compared in upper case.
                                If cmdl.Name.ToUpper = "SQLSERVER:" And name.ToUpper = "SQLPS" Then Continue For
                                Dim dr As DataRow
                                dr = table.NewRow
                                dr("name") = cmdl.Name
                                dr("Definition") = cmdl.Definition
                                dr("Module") = name
                                Dim guid As String = System.Guid.NewGuid.ToString
                                dr("guid") = guid
                                Dim pss As System.Collections.ObjectModel.ReadOnlyCollection(Of CommandParameterSetInfo) = cmdl.ParameterSets

                                Dim result2 As System.Collections.ObjectModel.Collection(Of PSObject)
                                If _isExiting Then Exit Sub
                                result2 = InvokeCommand("get-help", "Name", cmdl.Name, "Full")
                                Dim y As New Dictionary(Of String, Boolean)
                                If result2.Count > 0 Then
                                    Dim help As PSObject = result2(0)

                                    Try
                                        dr("Description") = ExpansionFactory.GetString(help, "Synopsis")
                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                    End Try

                                    Dim table2 As DataTable = _mainDatabase.Tables("CmdletParameters")
                                    If help.Properties("parameters") IsNot Nothing Then
                                        Dim hp As PSObject = TryCast(CType(help.Properties("parameters"), PSPropertyInfo).Value, PSObject)
                                        If hp IsNot Nothing AndAlso hp.Properties("parameter") IsNot Nothing Then
                                            Try
                                                Dim Eroflist As System.Collections.ICollection = TryCast(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.Generic.ICollection(Of PSObject))

                                                If Eroflist Is Nothing Then
                                                    If PSVersion.Major < 3 Then
                                                        Dim cp0 As ParseCmdletParameter = ExpansionFactory.GetParameter(CType(CType(hp.Properties("Parameter"), PSPropertyInfo).Value, PSObject))
                                                        Dim ar0 As DataRow = table2.NewRow
                                                        ar0("Name") = cp0.Name
                                                        y.Add(cp0.Name.ToLower, True)
                                                        ar0("Description") = ExpansionFactory.Collection2String(cp0.Description)
                                                        ar0("GUID") = guid
                                                        table2.Rows.Add(ar0)
                                                    Else
                                                        For Each pa2 As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                                            Dim cp2 As ParseCmdletParameter = ExpansionFactory.GetParameter(pa2)
                                                            Dim ar2 As DataRow = table2.NewRow
                                                            ar2("Name") = cp2.Name
                                                            y.Add(cp2.Name.ToLower, True)
                                                            Dim desc2 As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp2.Description))
                                                            ar2("Description") = desc2
                                                            ar2("GUID") = guid
                                                            table2.Rows.Add(ar2)
                                                        Next
                                                    End If
                                                Else
                                                    For Each pa As PSObject In CType(CType(hp.Properties("parameter"), PSPropertyInfo).Value, System.Collections.IEnumerable)
                                                        Dim cp As ParseCmdletParameter = ExpansionFactory.GetParameter(pa)
                                                        Dim ar As DataRow = table2.NewRow
                                                        ar("Name") = cp.Name
                                                        y.Add(cp.Name.ToLower, True)
                                                        Dim desc As String = System.Web.HttpUtility.HtmlEncode(ExpansionFactory.Collection2String(cp.Description))
                                                        ar("Description") = desc
                                                        ar("GUID") = guid
                                                        table2.Rows.Add(ar)
                                                    Next
                                                End If

                                            Catch ex As Exception
                                                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                                            End Try
                                        End If
                                    End If

                                    ' Unlike the cmdlet branch, ParameterSets is tested for
                                    ' Nothing before it is walked.
                                    If pss IsNot Nothing Then
                                        For Each ps As CommandParameterSetInfo In pss
                                            For Each par As CommandParameterInfo In ps.Parameters
                                                If Not y.ContainsKey(par.Name.ToLower) Then
                                                    Dim ar As DataRow = table2.NewRow
                                                    ar("Name") = par.Name
                                                    Select Case par.Name.ToLower
                                                        Case "verbose"
                                                            ar("Description") = "Displays detailed information about the operation performed by the command. This information resembles the information in a trace or in a transaction log. This parameter works only when the command generates a verbose message. For example, this parameter works when a command contains the Write-Verbose cmdlet."
                                                        Case "debug"
                                                            ar("Description") = "Displays programmer-level detail about the operation performed by the command. This parameter works only when the command generates a debugging message. For example, this parameter works when a command contains the Write-Debug cmdlet."
                                                        Case "warningaction"
                                                            ar("Description") = "Determines how the cmdlet responds to a warning from the command. ""Continue"" is the default value. This parameter works only when the command generates a warning message. For example, this parameter works when a command contains the Write-Warning cmdlet."
                                                        Case "warningvariable"
                                                            ar("Description") = "Stores warnings about the command in the specified variable. To append the warnings to the variable content, instead of replacing any warnings that might already be stored there, type a plus sign (+) before the variable name."
                                                        Case "erroraction"
                                                            ar("Description") = "Determines how the cmdlet responds to a non-terminating error from the command. This parameter works only when the command generates a debugging message. For example, this parameters works when a command contains the Write-Error cmdlet."
                                                        Case "errorvariable"
                                                            ar("Description") = "Stores error messages about the command in the specified variable and in the $Error automatic variable. For more information, type the following command: get-help about_automatic_variables. By default, new error messages overwrite error messages that are already stored in the variable. To append the error message to the variable content, type  a plus sign (+) before the variable name."
                                                        Case "outvariable"
                                                            ar("Description") = "Stores output objects from the command in the specified variable and displays it at the command line. To add the output to the variable, instead of replacing any output that might already be stored there, type a plus sign (+) before the variable name."
                                                        Case "outbuffer"
                                                            ar("Description") = "Determines the number of objects to accumulate in a buffer before any objects are sent through the pipeline. If you omit this parameter, objects are sent as they are generated. This resource management parameter is designed for advanced users. When you use this parameter, Windows PowerShell does not call the next cmdlet in the pipeline until the number of objects generated equals OutBuffer + 1. Thereafter, it sends all objects as they are generated."
                                                        Case "whatif"
                                                            ar("Description") = "Displays a message that describes the effect of the command, instead of executing the command."
                                                        Case "confirm"
                                                            ar("Description") = "Prompts you for confirmation before executing the command."
                                                        Case "usetransaction"
                                                            ar("Description") = "This parameter includes the command in the active transaction. You can use the full parameter name or its alias, UseTx. The parameter can only be used when the session contains an active transaction. If you enter a command with the UseTransaction parameter when there is no active transaction, the command fails."
                                                        Case "asjob"
                                                            ar("Description") = "When using the AsJob parameter, the command returns the same type of job object that Start-Job returns. You can save the job object in a variable or use a Get-Job command to get the job."
                                                        Case "throttlelimit"
                                                            ar("Description") = "Specifies the maximum number of concurrent connections that can be established to run this command. If you omit this parameter or enter a value of 0, the default value, 32, is used. The throttle limit applies only to the current command, not to the session or to the computer."
                                                        Case "recurse"
                                                            If cmdl.Name.ToLower = "get-wmiobject" Then
                                                                ar("Description") = "In combination with the list parameter, recurse lists recursively all wmi classes in the specified namespace and child namespaces. You can specify the start namespace with the -namespace parameter, or else root\cimv2 is used."
                                                            Else
                                                                ar("Description") = "Recursively includes all child elements."
                                                            End If
                                                        Case Else
                                                            ar("Description") = par.ParameterType.Name
                                                    End Select
                                                    ar("GUID") = guid
                                                    table2.Rows.Add(ar)
                                                    y.Add(par.Name.ToLower, True)
                                                End If

                                            Next
                                        Next
                                    End If
                                End If
                                ' Function rows go into ModuleCommands with the same Module and
                                ' GUID scheme as cmdlets.
                                table.Rows.Add(dr)
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    End If


                Next
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try

        End Sub
        ''' <summary>
        ''' Builds a pipeline with one command, commandName -parameterName value, plus -switchName
        ''' set to True when given; e.g. get-help, Name, Get-Item, Full runs get-help -Name Get-Item
        ''' -Full on runspaceHelp and returns its output synchronously. A terminating error inside
        ''' the command makes Invoke throw to the caller.
        ''' </summary>
        Private Shared Function InvokeCommand(ByVal commandName As String, ByVal parameterName As String, ByVal value As String, Optional ByVal switchName As String = Nothing) As System.Collections.ObjectModel.Collection(Of PSObject)
            Dim pipe As Pipeline = runspaceHelp.CreatePipeline()
            Dim cmd As New System.Management.Automation.Runspaces.Command(commandName)
            cmd.Parameters.Add(parameterName, value)
            If switchName IsNot Nothing Then cmd.Parameters.Add(switchName, True)
            pipe.Commands.Add(cmd)
            Return pipe.Invoke
        End Function
        ''' <summary>
        ''' Looks for the localized XML documentation of an assembly: first &lt;assembly
        ''' folder&gt;\&lt;UI language&gt;\&lt;assembly name&gt;.xml, e.g. lib.dll with a German UI
        ''' gives de\lib.xml beside it, then the same language folder under each subfolder of
        ''' %windir%\Microsoft.NET\Framework, stopping at the first file found. asmlocation is
        ''' declared without a type. When nothing is found it returns the last path tried, which
        ''' does not exist, so callers check File.Exists.
        ''' </summary>
        Private Shared Function GetHelpFile(ByVal asmlocation) As String
            Dim result As String = ""
            ' The help file shares the assembly's base name with an .xml extension.
            Dim p As String = Path.ChangeExtension(asmlocation, ".xml")
            result = Path.GetDirectoryName(asmlocation)
            result = Path.Combine(result, Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName)
            result = Path.Combine(result, Path.GetFileName(p))
            If File.Exists(result) = False Then
                Dim rootDir As DirectoryInfo
                ' The fallback visits the framework folders in the order GetDirectories returns
                ' them.
                Dim cd As String = Environment.ExpandEnvironmentVariables("%windir%\Microsoft.NET\Framework")
                rootDir = New DirectoryInfo(cd)
                For Each subDir As DirectoryInfo In rootDir.GetDirectories
                    result = Path.Combine(subDir.FullName, Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName)
                    result = Path.Combine(result, Path.GetFileName(p))
                    If File.Exists(result) Then
                        Exit For
                    End If
                Next
            End If
            Return result
        End Function
        ''' <summary>
        ''' Returns the parsed help XML for an assembly path, or Nothing when the assembly or its
        ''' help file is missing. The name mscorlib is replaced by the assembly location of the
        ''' entry GlobalVars.loadedAsm holds under system.int32. The chosen help path is cached per
        ''' assembly and the parsed document per help path, so later calls reuse both.
        ''' </summary>
        Private Shared Function GetHelpFileXML(ByVal asmlocation As String) As XmlDocument
            If asmlocation = "mscorlib" Then
                Try
                    ' If the lookup fails the error is logged and mscorlib stays as the path,
                    ' which the existence test below rejects.
                    asmlocation = GlobalVars.loadedAsm("system.int32").Assembly.Location
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            End If
            If Not IO.File.Exists(asmlocation) Then Return Nothing
            Dim s As String
            ' Both caches key on lower-cased strings, so paths differing only in case share an
            ' entry.
            If _cacheFileName.ContainsKey(asmlocation.ToLower) Then
                s = _cacheFileName(asmlocation.ToLower)
            Else
                s = GetHelpFile(asmlocation)
                _cacheFileName(asmlocation.ToLower) = s
            End If
            If File.Exists(s) Then
                If Not _cacheXML.ContainsKey(s.ToLower) Then
                    Dim xml As New XmlDocument
                    ' With no resolver, Load does not fetch any external DTD or entity the file
                    ' refers to.
                    xml.XmlResolver = Nothing
                    xml.Load(s)
                    _cacheXML.Add(s.ToLower, xml)
                    Return xml
                Else
                    Return _cacheXML(s.ToLower)
                End If
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' signature is a member ID in the doc file format, e.g.
        ''' M:System.IO.File.Exists(System.String); with parametername path the XPath picks that
        ''' member's param element named path. Returns the first match as plain text through
        ''' StripXML, or Nothing.
        ''' </summary>
        Private Shared Function CreateSignatureForParameter(ByVal signature As String, ByVal asmlocation As String, ByVal parametername As String) As String
            Dim xml As XmlDocument = GetHelpFileXML(asmlocation)
            If xml Is Nothing Then Return Nothing
            Dim l As XmlNodeList = xml.SelectNodes("//member[@name='" + signature + "']/param[@name='" + parametername + "']")
            If l.Count > 0 Then
                Return StripXML(l(0).InnerXml)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Looks up a member's summary: first the exact member ID, then any member whose ID starts
        ''' with signature followed by an opening parenthesis, so M:System.IO.File.Open without a
        ''' parameter list finds the first Open overload in the file. If the prefix query throws, l
        ''' keeps the empty exact-match result and Nothing is returned.
        ''' </summary>
        Private Shared Function CreateSignature(ByVal signature As String, ByVal asmlocation As String) As String
            CLog.WriteLog("Creating from sig, getting filename")
            Dim xml As XmlDocument = GetHelpFileXML(asmlocation)
            If xml Is Nothing Then Return Nothing
            CLog.WriteLog("Searching for sig " + signature)
            Dim l As XmlNodeList = xml.SelectNodes("//member[@name='" + signature + "']/summary")
            If l.Count > 0 Then
                CLog.WriteLog("found, proc xml")
                Return StripXML(l(0).InnerXml)
            Else
                Try
                    CLog.WriteLog("trying startswith")
                    l = xml.SelectNodes("//member[starts-with(@name, '" + signature + "(')]/summary")
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
                If l.Count > 0 Then
                    Return StripXML(l(0).InnerXml)
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Turns a doc comment fragment into plain text. Wrapping it in docroot gives the reader
        ''' one root, so fragments with several top-level nodes parse. Start tags add headings or
        ''' inline names, text nodes are added with whitespace runs collapsed, and other nodes,
        ''' including end tags and whitespace-only nodes, add nothing. Example: Opens &lt;see
        ''' cref="T:System.IO.FileStream"/&gt; on &lt;paramref name="path"/&gt;. becomes Opens
        ''' System.IO.FileStream on path.
        ''' </summary>
        Friend Shared Function StripXML(ByVal doc As String) As String
            Dim sr As StringReader = New StringReader("<docroot>" + doc + "</docroot>")
            Dim xr As XmlTextReader = New XmlTextReader(sr)
            Dim result As New StringBuilder
            Dim ls As String
            ' Collapses any run of whitespace, including line breaks from the XML indentation, to
            ' one space.
            Dim ws As Regex = New Regex("\s+")
            Dim s As String
            Try
                ' The first Read lands on docroot, which falls into Case Else; the loop then
                ' handles the current node before advancing.
                xr.Read()
                Do
                    If xr.NodeType = XmlNodeType.Element Then
                        s = xr.Name.ToLowerInvariant
                        Select Case s
                            Case "filterpriority"
                                ' Skip moves past the element and everything inside it.
                                xr.Skip()
                            Case "remarks"
                                result.Append(Environment.NewLine)
                                result.Append("Remarks:")
                                result.Append(Environment.NewLine)
                            Case "example"
                                result.Append(Environment.NewLine)
                                result.Append("Example:")
                                result.Append(Environment.NewLine)
                            Case "exception"
                                result.Append(Environment.NewLine)
                                ' Exception entries start a line with the exception type from
                                ' cref, e.g. T:System.ArgumentNullException gives
                                ' System.ArgumentNullException followed by a colon.
                                result.Append(GetCref(xr.Item("cref")))
                                result.Append(": ")
                            Case "returns"
                                result.Append(Environment.NewLine)
                                result.Append("Returns: ")
                            Case "see"
                                result.Append(GetCref(xr.Item("cref")))
                                ' see carries either cref or langword; Append with Nothing adds
                                ' nothing, so <see langword="null"/> yields just null.
                                result.Append(xr.Item("langword"))
                            Case "seealso"
                                result.Append(Environment.NewLine)
                                result.Append("See also: ")
                                result.Append(GetCref(xr.Item("cref")))
                            Case "paramref"
                                result.Append(xr.Item("name"))
                            Case "param"
                                result.Append(Environment.NewLine)
                                ' Whitespace inside the name attribute is collapsed the same way
                                ' as text.
                                result.Append(ws.Replace(xr.Item("name").Trim, " "))
                                result.Append(": ")
                            Case "value"
                                result.Append(Environment.NewLine)
                                result.Append("Value: ")
                                result.Append(Environment.NewLine)
                            Case "br", "para"
                                result.Append(Environment.NewLine)
                            Case Else
                        End Select
                    ElseIf xr.NodeType = XmlNodeType.Text Then
                        ' Collapsed text keeps a single leading or trailing space, so words on
                        ' either side of an inline element stay apart.
                        result.Append(ws.Replace(xr.Value, " "))
                    End If
                Loop While xr.Read
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                ' A malformed fragment comes back as the raw XML text rather than Nothing.
                Return doc
            End Try
            Return result.ToString
        End Function
        ''' <summary>
        ''' Drops the one-letter kind prefix of a doc ID, e.g. T:System.String gives System.String
        ''' and M:System.IO.File.Exists(System.String) gives System.IO.File.Exists(System.String).
        ''' Nothing or blank gives an empty string, and IDs without a colon in second place come
        ''' back unchanged.
        ''' </summary>
        Private Shared Function GetCref(ByVal cref As String) As String
            If cref Is Nothing OrElse cref.Trim.Length = 0 Then Return ""
            If cref.Length < 2 Then Return cref
            ' A colon in second place marks a kind prefix such as T:, M:, P: or F:.
            If cref.Substring(1, 1) = ":" Then
                Return cref.Substring(2, cref.Length - 2)
            Else
                Return cref
            End If
        End Function
    End Class
End Namespace
