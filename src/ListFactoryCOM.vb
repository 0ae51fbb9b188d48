' Builds and caches lookup lists for code completion. It collects registry key names under
' HKEY_CLASSES_ROOT that have a CLSID subkey, WMI namespaces found by recursing from "root", and
' the non-association WMI classes of a namespace with their descriptions. After the first call
' each list is kept in a shared array or dictionary and also written under
' GlobalVars._cachefolder, so later sessions read the file instead of querying the registry or
' WMI. The PID list goes to gzip-compressed XML and the WMI lists to plain DataSet XML. Every
' cache is a one-table DataSet of string columns built by CreateUniversalDatabase.
Imports System.IO
Public Class ListFactoryCOM

    Private Shared _namespaces As DataSet = Nothing
    Private Shared _classes As DataSet = Nothing
    Private Shared _pids As DataSet = Nothing
    ''' <summary>
    ''' Shared by GetWMINamespaceAsString and GetWMIClassesAsString. While either is running, a call
    ''' to either one returns Nothing.
    ''' </summary>
    Private Shared _busy As Boolean = False

    ''' <summary>
    ''' Stays Nothing until the first GetPIDsAsString call; after that the same array instance is
    ''' returned.
    ''' </summary>
    Private Shared __PIDs() As String = Nothing
    Friend Shared Function GetPIDsAsString() As String()
        If __PIDs Is Nothing Then
            Dim ds As DataSet = GetPIDs()
            Dim list As New List(Of String)
            For Each r As DataRow In ds.Tables("PIDS").Select
                list.Add(CStr(r.Item("PID")))
            Next
            __PIDs = list.ToArray
        End If
        Return __PIDs
    End Function

    Private Shared __WMINamespaces() As String = Nothing
    ''' <summary>
    ''' An empty dictionary writes nothing, so any existing file for that name is left as it was.
    ''' Otherwise each key becomes one row, and WriteXml replaces the file name &amp; ".xml" in the
    ''' cache folder.
    ''' </summary>
    Friend Shared Sub SaveSortedDict(ByVal name As String, ByVal dict As SortedDictionary(Of String, String))

        If dict.Keys.Count = 0 Then
            Return
        End If
        Dim tablename As String = "Entries"
        Dim fields As String = "Key;Value"
        Dim file As String = name & ".xml"

        ' CreateUniversalDatabase lowercases column names. Lookups such as "Key" still resolve
        ' because DataTable column lookup falls back to a case-insensitive match.
        Dim ds As DataSet = CreateUniversalDatabase(tablename, fields.Split(";"c))
        Dim path As String = IO.Path.Combine(GlobalVars._cachefolder, file)
        For Each key As String In dict.Keys
            Dim r As DataRow = ds.Tables(tablename).NewRow
            r.Item("Key") = key
            r.Item("Value") = dict(key)
            ds.Tables(tablename).Rows.Add(r)
        Next
        ds.WriteXml(path)
    End Sub

    ''' <summary>
    ''' Merges rather than replaces: keys already in dict keep their values, and a missing file
    ''' leaves dict unchanged.
    ''' </summary>
    Friend Shared Sub LoadSortedDict(ByVal name As String, ByRef dict As SortedDictionary(Of String, String))

        Dim file As String = name & ".xml"

        Dim path As String = IO.Path.Combine(GlobalVars._cachefolder, file)
        If Not IO.File.Exists(path) Then
            Return
        End If

        Dim tablename As String = "Entries"
        Dim fields As String = "Key;Value"

        ' The schema is built before ReadXml so the rows load into the "Entries" table as string
        ' columns.
        Dim ds As DataSet = CreateUniversalDatabase(tablename, fields.Split(";"c))
        ds.ReadXml(path)


        For Each r As DataRow In ds.Tables(tablename).Rows
            Dim key As String = CStr(r.Item("Key"))
            If Not dict.ContainsKey(key) Then
                Dim value As String = CStr(r.Item("Value"))
                dict.Add(key, value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keyed by the lowercased namespace, so "ROOT\CIMV2" and "root\cimv2" share one entry.
    ''' </summary>
    Private Shared __WMIClasses As New System.Collections.Generic.Dictionary(Of String, String())
    Private Shared _WMINamespaces As New Collection

    ''' <summary>
    ''' Checks in this order: the in-memory array, the busy guard, the cache file, then live WMI
    ''' enumeration. A cache file only counts if it has at least one row; otherwise the namespaces
    ''' are enumerated again and the file is rewritten.
    ''' </summary>
    Friend Shared Function GetWMINamespaceAsString() As String()

        If __WMINamespaces IsNot Nothing Then
            Return __WMINamespaces
        End If

        If _busy Then
            Return Nothing
        End If
        _busy = True
        Try

        Dim tablename As String = "Namespaces"
        Dim fields As String = "Namespace"
        Dim file As String = "wminamespaces.xml"


        Dim ds As DataSet = CreateUniversalDatabase(tablename, fields.Split(";"c))
        Dim namespaceFile As String = IO.Path.Combine(GlobalVars._cachefolder, file)
        Dim load As Boolean = False
        If System.IO.File.Exists(namespaceFile) Then
            Try
                ds.ReadXml(namespaceFile)
                If ds.Tables(tablename).Rows.Count > 0 Then
                    load = True
                End If


            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        End If

        If Not load Then
            ' Fills ds with every namespace below root. For example, an instance named "cimv2"
            ' under "root" becomes the row "root\cimv2", followed by its own children.
            GetNamespaces("root", ds)

            ds.WriteXml(namespaceFile)

        End If

        Dim list As New List(Of String)
        For Each r As DataRow In ds.Tables(tablename).Select
            ' Here fields is the single name "Namespace", so it also serves as the column key.
            list.Add(CStr(r.Item(fields)))

        Next
        __WMINamespaces = list.ToArray

        Finally
            ' The Finally block clears the flag even when loading throws, so later calls are not
            ' locked out.
            _busy = False
        End Try

        Return __WMINamespaces

    End Function

    ''' <summary>
    ''' The cache file name replaces backslashes with dashes, so "root\cimv2" maps to
    ''' "root-cimv2-wmiclasses.xml". With no file and force False, no query runs and an empty array
    ''' is stored for that namespace. Later calls then return that empty array for the rest of the
    ''' process, even with force True.
    ''' </summary>
    Friend Shared Function GetWMIClassesAsString(ByVal ns As String, ByVal force As Boolean) As String()

        If __WMIClasses.ContainsKey(ns.ToLower) Then
            Return __WMIClasses(ns.ToLower)
        End If

        If _busy Then
            Return Nothing
        End If
        _busy = True
        Try

        Dim tablename As String = "WMIClasses"
        Dim fields As String = "Class;Description"
        Dim file As String = ns.Replace("\", "-") & "-wmiclasses.xml"

        Dim ds As DataSet = CreateUniversalDatabase(tablename, fields.Split(";"c))

        Dim namespaceFile As String = IO.Path.Combine(GlobalVars._cachefolder, file)
        If System.IO.File.Exists(namespaceFile) Then
            Try
                ds.ReadXml(namespaceFile)
                If ds.Tables(tablename).Rows.Count > 0 Then
                End If


            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        Else
            If force Then
                GetWMIClasses(ns, ds)
                ds.WriteXml(namespaceFile)
            End If

        End If

        Dim list As New List(Of String)
        For Each r As DataRow In ds.Tables(tablename).Select
            ' Each entry joins the class name and its description with the separator Chr(254), so
            ' callers can split them apart.
            list.Add(r.Item("Class") & Chr(254) & r.Item("Description"))

        Next
        __WMIClasses.Add(ns.ToLower, list.ToArray)

        Finally
            _busy = False
        End Try

        Return __WMIClasses(ns.ToLower)

    End Function
    ''' <summary>
    ''' Each call rebuilds _pids. If pids.bin exists, it is read as gzip-compressed XML; if that
    ''' read fails, the error is logged and whatever rows were read are returned, without rebuilding
    ''' the file. Without the file, the registry is scanned and the result is written to pids.bin.
    ''' </summary>
    Private Shared Function GetPIDs() As DataSet

        Dim tablename As String = "PIDS"
        Dim fields As String = "PID"
        _pids = CreateUniversalDatabase(tablename, fields.Split(";"c))

        Dim binFile As String = IO.Path.Combine(GlobalVars._cachefolder, "pids.bin")
        If System.IO.File.Exists(binFile) Then
            Try
                Using fileStream1 As System.IO.FileStream = System.IO.File.Open(binFile, IO.FileMode.Open)
                ' SharpZipLib's GZipInputStream decompresses the file so ReadXml can parse the XML
                ' inside it.
                Dim inStream2 As IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fileStream1)
                _pids.ReadXml(inStream2)
                inStream2.Close()
                fileStream1.Close()
                Return _pids
                End Using
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        Else
            Call _GetPIDs(_pids)
            Dim fileStream3 As System.IO.FileStream = System.IO.File.Open(binFile, IO.FileMode.Create)

            ' Writes the same gzip-wrapped XML form that the read branch expects.
            Dim outStream As IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(fileStream3)
            _pids.WriteXml(outStream)
            outStream.Close()
            fileStream3.Close()

            Return _pids
        End If
        Return _pids
    End Function
    ''' <summary>
    ''' Adds one row for each top-level key under HKEY_CLASSES_ROOT that has a CLSID subkey; for
    ''' example, a key "A.B" with "A.B\CLSID" is added as "A.B". Keys are opened read-only and each
    ''' opened CLSID key is closed.
    ''' </summary>
    Private Shared Sub _GetPIDs(ByRef _pids As DataSet)
        Dim CLASSES_ROOT As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("", False)
        Dim clsIDKey As Microsoft.Win32.RegistryKey
        For Each key As String In CLASSES_ROOT.GetSubKeyNames
            clsIDKey = CLASSES_ROOT.OpenSubKey(key & "\CLSID", False)
            If clsIDKey IsNot Nothing Then

                Dim r As DataRow = _pids.Tables("PIDS").NewRow
                r.Item("PID") = key
                _pids.Tables("PIDS").Rows.Add(r)
                clsIDKey.Close()
            End If

        Next
        CLASSES_ROOT.Close()

    End Sub
    ''' <summary>
    ''' Builds _namespaces once per process. It first tries a cache file at a fixed absolute path;
    ''' if the file is missing or unreadable, it enumerates from "root" and writes the file. GetWMI
    ''' is its caller.
    ''' </summary>
    Private Shared Function GetNamespaces() As DataSet
        If _namespaces Is Nothing Then

            Dim namespaceFile As String = "c:\users\galdalor\sources\wminamespaces.xml"

            Dim fields As String = "Namespace"
            Dim tablename As String = "Namespaces"
            _namespaces = CreateUniversalDatabase(tablename, fields.Split(";"c))

            If System.IO.File.Exists(namespaceFile) Then
                Try
                    _namespaces.ReadXml(namespaceFile)
                    Return _namespaces

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

            End If


            ' The one-argument overload appends to the shared _namespaces, so the DataSet must
            ' exist before this call.
            GetNamespaces("root")

            _namespaces.WriteXml(namespaceFile)
        End If
        Return _namespaces

    End Function

    ''' <summary>
    ''' The meta_class query with EnumerateDeep returns every class in the namespace, including
    ''' subclasses. Amended qualifiers are requested so the Description qualifier is available.
    ''' Query errors are logged, and rows added before the failure stay in _ds.
    ''' </summary>
    Private Shared Sub GetWMIClasses(ByVal ns As String, ByRef _ds As DataSet)
        Dim options As New System.Management.EnumerationOptions
        options.EnumerateDeep = True
        options.UseAmendedQualifiers = True

        Using searcher As New System.Management.ManagementObjectSearcher( _
            New System.Management.ManagementScope(ns), _
            New System.Management.WqlObjectQuery("select * from meta_class"), _
            options)
        Dim tablename As String = "WMIClasses"
        Try
            Using results As System.Management.ManagementObjectCollection = searcher.Get()
            For Each info As System.Management.ManagementClass In results
                Dim cn As String = info.ClassPath.ClassName

                ' Skips system classes starting with "__" and names starting with "ms_". This test
                ' is case-sensitive, unlike the namespace filter.
                If Not cn.StartsWith("__") AndAlso Not cn.StartsWith("ms_") Then
                    Dim association As Boolean = False
                    Try

                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                    Try
                        If info.Qualifiers.Count > 0 Then

                            ' If a class has no association qualifier, this lookup throws. The
                            ' empty Catch leaves association False, so the class is kept.
                            association = CBool(info.Qualifiers("association").Value)

                        End If
                    Catch ex As Exception

                    End Try
                    If Not association Then
                        Dim r As DataRow = _ds.Tables(tablename).NewRow
                        r.Item("Class") = cn
                        Try
                            If info.Qualifiers.Count > 0 Then

                                ' A missing Description qualifier throws and is caught below,
                                ' leaving an empty description.
                                r.Item("Description") = info.Qualifiers("Description").Value
                            Else
                                r.Item("Description") = ""

                            End If

                        Catch

                            r.Item("Description") = ""
                        End Try
                        _ds.Tables(tablename).Rows.Add(r)
                    End If

                End If
                ' Each class object is disposed once its name and qualifiers have been read.
                info.Dispose()
            Next
            End Using
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbCrLf & e.Source & vbCrLf & e.StackTrace)
        End Try
        End Using

    End Sub

    ''' <summary>
    ''' Builds one table of classes across all namespaces from GetNamespaces, recording each row's
    ''' namespace. It is built once per process and cached to a fixed absolute path. A read failure
    ''' falls through to a full rebuild.
    ''' </summary>
    Private Shared Function GetWMI() As DataSet
        Dim namespaceFile As String = "c:\users\galdalor\sources\wmi.xml"
        If _classes Is Nothing Then
            Dim options As New System.Management.EnumerationOptions

            Dim tablename As String = "WMI"
            Dim fields As String = "Class;Description;Namespace"
            _classes = CreateUniversalDatabase(tablename, fields.Split(";"c))


            If System.IO.File.Exists(namespaceFile) Then
                Try
                    _classes.ReadXml(namespaceFile)
                    Return _classes

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

            End If
            options.EnumerateDeep = True
            options.UseAmendedQualifiers = True

            ' Skips rows with a null namespace and visits namespaces in ascending order.
            For Each ns As DataRow In GetNamespaces.Tables("Namespaces").Select("Namespace is not null", "Namespace ASC")
                Dim name As String = CStr(ns("Namespace"))
                Dim searcher As New System.Management.ManagementObjectSearcher( _
                    New System.Management.ManagementScope(name), _
                    New System.Management.WqlObjectQuery("select * from meta_class"), _
                    options)


                ' A failure in one namespace is logged and the loop moves on to the next
                ' namespace.
                Try
                    For Each info As System.Management.ManagementClass In searcher.Get()
                        Dim cn As String = info.ClassPath.ClassName

                        If Not cn.StartsWith("__") AndAlso Not cn.StartsWith("ms_") Then
                            Dim association As Boolean = False
                            Try

                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                            Try
                                If info.Qualifiers.Count > 0 Then

                                    association = CBool(info.Qualifiers("association").Value)

                                End If
                            Catch ex As Exception

                            End Try
                            If Not association Then
                                Dim r As DataRow = _classes.Tables("WMI").NewRow
                                r.Item("Class") = cn
                                Try
                                    If info.Qualifiers.Count > 0 Then

                                        r.Item("Description") = info.Qualifiers("Description").Value
                                    Else
                                        r.Item("Description") = ""

                                    End If

                                Catch

                                    r.Item("Description") = ""
                                End Try
                                r.Item("Namespace") = name
                                _classes.Tables("WMI").Rows.Add(r)
                            End If

                        End If
                    Next
                Catch e As Exception
                    CLog.WriteLog("Error :" & e.Message & vbCrLf & e.Source & vbCrLf & e.StackTrace)
                End Try

            Next
            _classes.WriteXml(namespaceFile)
        End If
        Return _classes

    End Function

    ''' <summary>
    ''' Walks depth-first, adding each namespace before its children, so the order is root\a,
    ''' root\a\b, then root\c. Each lookup has a one-second timeout, and "ms_" names are filtered
    ''' case-insensitively. A failure stops only the remaining siblings at that level.
    ''' </summary>
    Private Shared Sub GetNamespaces(ByVal name As String)
        Dim options As New System.Management.ObjectGetOptions
        options.Timeout = New System.TimeSpan(0, 0, 1)
        options.UseAmendedQualifiers = False
        Dim rootNamespaces As New System.Management.ManagementClass(New System.Management.ManagementScope(name), _
                    New System.Management.ManagementPath("__namespace"), options)

        Try
            For Each rootNamespace As System.Management.ManagementObject In rootNamespaces.GetInstances
                Dim NS As String = rootNamespace("Name").ToString()
                If Not NS.ToLower.StartsWith("ms_") Then
                    Dim fname As String = name & "\" & NS
                    Dim r As DataRow = _namespaces.Tables("Namespaces").NewRow
                    r.Item("Namespace") = fname
                    _namespaces.Tables("Namespaces").Rows.Add(r)
                    Call GetNamespaces(fname)
                End If

            Next
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbCrLf & e.Source & vbCrLf & e.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Same walk as the overload above, but it fills the caller's DataSet instead of the shared
    ''' _namespaces. This is the overload GetWMINamespaceAsString uses.
    ''' </summary>
    Private Shared Sub GetNamespaces(ByVal name As String, ByRef _ds As DataSet)
        Dim options As New System.Management.ObjectGetOptions
        options.Timeout = New System.TimeSpan(0, 0, 1)
        options.UseAmendedQualifiers = False
        Dim rootNamespaces As New System.Management.ManagementClass(New System.Management.ManagementScope(name), _
                    New System.Management.ManagementPath("__namespace"), options)

        Try
            For Each rootNamespace As System.Management.ManagementObject In rootNamespaces.GetInstances
                Dim NS As String = rootNamespace("Name").ToString()
                If Not NS.ToLower.StartsWith("ms_") Then
                    Dim fname As String = name & "\" & NS
                    Dim r As DataRow = _ds.Tables("Namespaces").NewRow
                    r.Item("Namespace") = fname
                    _ds.Tables("Namespaces").Rows.Add(r)
                    Call GetNamespaces(fname, _ds)
                End If

            Next
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbCrLf & e.Source & vbCrLf & e.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Creates a DataSet with one table of string columns named after the lowercased fields. For
    ''' example, "Class;Description" gives the columns "class" and "description".
    ''' </summary>
    Private Shared Function CreateUniversalDatabase(ByVal tablename As String, ByVal fields() As String) As DataSet
        Dim _ds As New DataSet

        Dim _tableCurrentRequest As New DataTable(tablename)
        Dim col As DataColumn
        For Each field As String In fields

            col = New DataColumn(field.ToLower(), System.Type.GetType("System.String"))
            _tableCurrentRequest.Columns.Add(col)
        Next

        _ds.Tables.Add(_tableCurrentRequest)
        Return _ds
    End Function

    ''' <summary>
    ''' Same as the array overload, except the column names come from the member names of the given
    ''' enum, lowercased.
    ''' </summary>
    Private Shared Function CreateUniversalDatabase(ByVal tablename As String, ByVal EnumName As System.Type) As DataSet

        Dim _ds As New DataSet
        Dim _tableCurrentRequest As New DataTable(tablename)

        Dim col As DataColumn
        For Each field As String In System.Enum.GetNames(EnumName)

            col = New DataColumn(field.ToLower(), System.Type.GetType("System.String"))
            _tableCurrentRequest.Columns.Add(col)
        Next

        _ds.Tables.Add(_tableCurrentRequest)
        Return _ds
    End Function

End Class
