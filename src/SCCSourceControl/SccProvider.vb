Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.SCCSourceControl

    ''' <summary>
    ''' A source-control plug-in that follows the MSSCCI interface: a native library named in the
    ''' registry, loaded with LoadLibrary, whose Scc* functions are called through delegates. The
    ''' pass flags tell how far setup got, so teardown can undo exactly that.
    ''' </summary>
    Public Class SccProvider

        Public Const SCC_OK As Integer = 0
        ''' <summary>
        ''' Buffer lengths in characters; each StringBuilder made from them gets one more slot, as
        ''' room for a C string's terminating null.
        ''' </summary>
        Private Const SCC_NAME_LEN As Integer = 31
        Private Const SCC_AUXLABEL_LEN As Integer = 31
        Private Const SCC_USER_LEN As Integer = 31
        Private Const SCC_PRJPATH_LEN As Integer = 300
        Private Const SCC_OPT_SCCCHECKOUTONLY_ADD As Integer = &H1
        ''' <summary>SccQueryInfo status bit: the file is under source control.</summary>
        Public Const SCC_STATUS_CONTROLLED As Integer = &H1
        ''' <summary>SccQueryInfo status bit: the file is checked out.</summary>
        Public Const SCC_STATUS_CHECKEDOUT As Integer = &H2

        ''' <summary>
        ''' The name of the plug-in as listed by MSSCCIList ("None" or "" for none).
        ''' </summary>
        Public MSSCCIName As String = ""
        ''' <summary>
        ''' Set by LoadLibrary, Initialize and OpenProject and cleared by FreeLibrary, Uninitialize
        ''' and CloseProject; only openpass is tested inside this class, and it gates every file
        ''' call.
        ''' </summary>
        Public loadpass As Boolean = False
        Public initpass As Boolean = False
        Public openpass As Boolean = False

        ''' <summary>
        ''' Seed values for the OpenProject dialog; after a successful SccGetProjPath they hold what
        ''' the plug-in returned. UserName starts as the Windows logon name.
        ''' </summary>
        Public UserName As String = Environment.UserName
        Public ProjectName As String = ""
        Public LocalPath As String = ""
        Public AuxPath As String = ""

        ''' <summary>
        ''' Entries read "Name#C#code#C#detail", with -1 as the code when a .NET exception was
        ''' caught; text the plug-in sends through TextOut is raised unchanged.
        ''' </summary>
        Friend Event LogEvent(ByVal text As String)

        ''' <summary>
        ''' Nonzero only while a library is loaded; FreeLibrary zeroes it, after which GetProc finds
        ''' nothing, so CloseProject and Uninitialize must run before FreeLibrary to reach the
        ''' plug-in.
        ''' </summary>
        Private _hModule As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Filled by SccInitialize through its ByRef argument and handed to every later Scc* call.
        ''' </summary>
        Private _context As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Held in a field, not a local, because a delegate marshaled to native code can be
        ''' garbage-collected once nothing managed refers to it, while the plug-in may still call it
        ''' after SccOpenProject returns.
        ''' </summary>
        Private _textOut As SccTextOutProc

#Region "native"
        <DllImport("kernel32", EntryPoint:="LoadLibraryW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Private Shared Function NativeLoadLibrary(ByVal path As String) As IntPtr
        End Function
        <DllImport("kernel32", EntryPoint:="FreeLibrary", SetLastError:=True)> _
        Private Shared Function NativeFreeLibrary(ByVal hModule As IntPtr) As Boolean
        End Function
        ''' <summary>
        ''' GetProcAddress exists only in an ANSI form, so the name is marshaled as ANSI and
        ''' ExactSpelling stops the marshaler from looking for A or W variants.
        ''' </summary>
        <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
        Private Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal procName As String) As IntPtr
        End Function

        ''' <summary>
        ''' The delegates match the plug-in's cdecl exports; strings go out as ANSI, and each
        ''' StringBuilder is a buffer the plug-in may write into, limited by its capacity.
        ''' </summary>
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccTextOutProc(<MarshalAs(UnmanagedType.LPStr)> ByVal display As String, ByVal mesgType As Integer) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccInitializeProc(ByRef context As IntPtr, ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal callerName As String, ByVal sccName As StringBuilder, ByRef sccCaps As Integer, ByVal auxPathLabel As StringBuilder, ByRef checkoutCommentLen As Integer, ByRef commentLen As Integer) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccUninitializeProc(ByVal context As IntPtr) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccGetProjPathProc(ByVal context As IntPtr, ByVal hWnd As IntPtr, ByVal user As StringBuilder, ByVal projName As StringBuilder, ByVal localPath As StringBuilder, ByVal auxProjPath As StringBuilder, ByVal allowChangePath As Boolean, ByRef isNew As Boolean) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccOpenProjectProc(ByVal context As IntPtr, ByVal hWnd As IntPtr, ByVal user As StringBuilder, <MarshalAs(UnmanagedType.LPStr)> ByVal projName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal localProjPath As String, ByVal auxProjPath As StringBuilder, <MarshalAs(UnmanagedType.LPStr)> ByVal comment As String, ByVal textOutProc As SccTextOutProc, ByVal flags As Integer) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccCloseProjectProc(ByVal context As IntPtr) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccFilesCommentProc(ByVal context As IntPtr, ByVal hWnd As IntPtr, ByVal nFiles As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal fileNames As String(), <MarshalAs(UnmanagedType.LPStr)> ByVal comment As String, ByVal flags As Integer, ByVal options As IntPtr) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccFilesProc(ByVal context As IntPtr, ByVal hWnd As IntPtr, ByVal nFiles As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal fileNames As String(), ByVal flags As Integer, ByVal options As IntPtr) As Integer
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
        Private Delegate Function SccQueryInfoProc(ByVal context As IntPtr, ByVal nFiles As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal fileNames As String(), <[In](), Out()> ByVal status As Integer()) As Integer

        ''' <summary>
        ''' The export is looked up again on every call and not cached; Nothing means no library or
        ''' no such export, and every caller then skips the native call.
        ''' </summary>
        Private Function GetProc(Of T As Class)(ByVal name As String) As T
            If _hModule = IntPtr.Zero Then Return Nothing
            Dim p As IntPtr = GetProcAddress(_hModule, name)
            If p = IntPtr.Zero Then Return Nothing
            Return TryCast(Marshal.GetDelegateForFunctionPointer(p, GetType(T)), T)
        End Function
#End Region

        ''' <summary>
        ''' The installed plug-ins: display name to the registry key (under HKLM) that holds the
        ''' plug-in's SCCServerPath. Empty when none are registered or the registry cannot be read.
        ''' </summary>
        Public Function MSSCCIList() As Dictionary(Of String, String)
            Dim list As New Dictionary(Of String, String)
            Try
                Using key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\SourceCodeControlProvider\InstalledSCCProviders")
                    If key IsNot Nothing Then
                        For Each name As String In key.GetValueNames()
                            ' An empty name is the key's default value and is skipped; each kept
                            ' value's data is the path of the plug-in's own registry key.
                            If name <> "" AndAlso Not list.ContainsKey(name) Then list.Add(name, CStr(key.GetValue(name)))
                        Next
                    End If
                End Using
            Catch ex As Exception
                ' Entries read before the failure stay in the list that is returned.
                Log("MSSCCIList#C#-1#C#" & ex.Message)
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Loads the plug-in library; loadpass tells whether it worked.
        ''' </summary>
        Public Function LoadLibrary(ByVal path As String) As Boolean
            ' Cleared first so that a failed or throwing load leaves it False.
            loadpass = False
            Try
                _hModule = NativeLoadLibrary(path)
                loadpass = (_hModule <> IntPtr.Zero)
                If Not loadpass Then Log("LoadLibrary#C#-1#C#Unable to load the source control plug-in " & path)
            Catch ex As Exception
                _hModule = IntPtr.Zero
                Log("LoadLibrary#C#-1#C#Unable to load the source control plug-in " & path & ": " & ex.Message)
            End Try
            Return loadpass
        End Function

        Public Sub FreeLibrary()
            Try
                If _hModule <> IntPtr.Zero Then NativeFreeLibrary(_hModule)
            Catch ex As Exception
                Log("FreeLibrary#C#-1#C#" & ex.Message)
            End Try
            ' Handle and flag are cleared even if FreeLibrary threw, so a later GetProc returns
            ' Nothing.
            _hModule = IntPtr.Zero
            loadpass = False
        End Sub

        ''' <summary>
        ''' Starts a session with the loaded plug-in (SccInitialize); initpass tells whether it
        ''' worked.
        ''' </summary>
        Public Function Initialize(ByVal callerName As String, ByVal hWnd As IntPtr) As Boolean
            initpass = False
            Dim f = GetProc(Of SccInitializeProc)("SccInitialize")
            ' A missing SccInitialize export returns False without a log entry.
            If f Is Nothing Then Return False
            Try
                ' 32 characters each: SCC_NAME_LEN or SCC_AUXLABEL_LEN plus the terminating null.
                Dim sccName As New StringBuilder(SCC_NAME_LEN + 1)
                Dim auxLabel As New StringBuilder(SCC_AUXLABEL_LEN + 1)
                Dim caps, checkoutCommentLen, commentLen As Integer
                ' _context goes ByRef so the plug-in stores its context there for all later calls;
                ' only the result code and the name reach the log.
                Dim r As Integer = f(_context, hWnd, callerName, sccName, caps, auxLabel, checkoutCommentLen, commentLen)
                Log("Initialize#C#" & r & "#C#" & sccName.ToString)
                ' Only a result of 0 (SCC_OK) counts as success; any other code, or an exception,
                ' leaves initpass False.
                initpass = (r = SCC_OK)
            Catch ex As Exception
                Log("Initialize#C#-1#C#" & ex.Message)
            End Try
            Return initpass
        End Function

        Public Sub Uninitialize()
            Dim f = GetProc(Of SccUninitializeProc)("SccUninitialize")
            Try
                If f IsNot Nothing Then Log("Uninitialize#C#" & f(_context) & "#C#")
            Catch ex As Exception
                Log("Uninitialize#C#-1#C#" & ex.Message)
            End Try
            ' Context and flag are reset whether the native call ran, was skipped for a missing
            ' export, or threw.
            _context = IntPtr.Zero
            initpass = False
        End Sub

        ''' <summary>
        ''' Lets the plug-in's own dialog choose a project, then opens it; openpass tells whether
        ''' it worked.
        ''' </summary>
        Public Function OpenProject(ByVal hWnd As IntPtr) As Boolean
            openpass = False
            Dim getPath = GetProc(Of SccGetProjPathProc)("SccGetProjPath")
            Dim open = GetProc(Of SccOpenProjectProc)("SccOpenProject")
            ' Both exports must exist before anything is called, so a plug-in lacking either never
            ' shows its dialog.
            If getPath Is Nothing OrElse open Is Nothing Then Return False
            Try
                ' Buffers are seeded with the current fields; user holds 32 characters and the
                ' three paths 301 each.
                Dim user As New StringBuilder(UserName, SCC_USER_LEN + 1)
                Dim proj As New StringBuilder(ProjectName, SCC_PRJPATH_LEN + 1)
                Dim local As New StringBuilder(LocalPath, SCC_PRJPATH_LEN + 1)
                Dim aux As New StringBuilder(AuxPath, SCC_PRJPATH_LEN + 1)
                Dim isNew As Boolean = False
                ' With allowChangePath True the plug-in's dialog may change every buffer; on a
                ' nonzero result the fields keep their old values and openpass stays False.
                Dim r As Integer = getPath(_context, hWnd, user, proj, local, aux, True, isNew)
                Log("GetProjPath#C#" & r & "#C#" & proj.ToString)
                If r <> SCC_OK Then Return False
                UserName = user.ToString
                ProjectName = proj.ToString
                LocalPath = local.ToString
                AuxPath = aux.ToString
                _textOut = New SccTextOutProc(AddressOf TextOut)
                ' The open uses the values just chosen: project and local path from the fields,
                ' user and aux as the same buffers, an empty comment and flags 0.
                r = open(_context, hWnd, user, ProjectName, LocalPath, aux, "", _textOut, 0)
                Log("OpenProject#C#" & r & "#C#" & ProjectName)
                openpass = (r = SCC_OK)
            Catch ex As Exception
                Log("OpenProject#C#-1#C#" & ex.Message)
            End Try
            Return openpass
        End Function

        Public Sub CloseProject()
            Dim f = GetProc(Of SccCloseProjectProc)("SccCloseProject")
            Try
                If f IsNot Nothing Then Log("CloseProject#C#" & f(_context) & "#C#" & ProjectName)
            Catch ex As Exception
                Log("CloseProject#C#-1#C#" & ex.Message)
            End Try
            ' openpass is cleared even if SccCloseProject is missing or throws, which blocks every
            ' later file call.
            openpass = False
        End Sub

        ''' <summary>
        ''' Checkout and Checkin take a comment and go through CallWithComment; Uncheckout and
        ''' GetLatest go through CallFiles. Each returns the plug-in's code, or -1 when the export
        ''' is missing, no project is open or an exception was caught.
        ''' </summary>
        Public Function Checkout(ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Return CallWithComment("SccCheckout", file, hWnd)
        End Function

        Public Function Checkin(ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Return CallWithComment("SccCheckin", file, hWnd)
        End Function

        Public Function Uncheckout(ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Return CallFiles("SccUncheckout", file, hWnd)
        End Function

        Public Function GetLatest(ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Return CallFiles("SccGet", file, hWnd)
        End Function

        ''' <summary>
        ''' The SCC_STATUS_* bits of one file, or 0 when they cannot be asked.
        ''' </summary>
        Public Function QueryInfo(ByVal file As String) As Integer
            Dim f = GetProc(Of SccQueryInfoProc)("SccQueryInfo")
            If f Is Nothing OrElse Not openpass Then Return 0
            Try
                ' A one-element array marshaled in and out, into which the plug-in writes the
                ' file's bits; a value of 3 means SCC_STATUS_CONTROLLED and SCC_STATUS_CHECKEDOUT
                ' are both set.
                Dim status(0) As Integer
                ' A nonzero result falls through to 0, so 0 also stands for a failed query and
                ' cannot be told apart from a file with no status bits.
                If f(_context, 1, New String() {file}, status) = SCC_OK Then Return status(0)
            Catch ex As Exception
                Log("QueryInfo#C#-1#C#" & ex.Message)
            End Try
            Return 0
        End Function

        Private Function CallWithComment(ByVal name As String, ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Dim f = GetProc(Of SccFilesCommentProc)(name)
            If f Is Nothing OrElse Not openpass Then Return -1
            Try
                ' One file, an empty comment, flags 0 and a null options pointer.
                Dim r As Integer = f(_context, hWnd, 1, New String() {file}, "", 0, IntPtr.Zero)
                ' Substring(3) drops the "Scc" prefix, so "SccCheckout" is logged as "Checkout";
                ' name must therefore be at least 3 characters long, which every caller's "Scc"
                ' name is.
                Log(name.Substring(3) & "#C#" & r & "#C#" & file)
                Return r
            Catch ex As Exception
                Log(name.Substring(3) & "#C#-1#C#" & ex.Message)
                Return -1
            End Try
        End Function

        Private Function CallFiles(ByVal name As String, ByVal file As String, ByVal hWnd As IntPtr) As Integer
            Dim f = GetProc(Of SccFilesProc)(name)
            If f Is Nothing OrElse Not openpass Then Return -1
            Try
                ' Same call shape as CallWithComment, without the comment argument.
                Dim r As Integer = f(_context, hWnd, 1, New String() {file}, 0, IntPtr.Zero)
                Log(name.Substring(3) & "#C#" & r & "#C#" & file)
                Return r
            Catch ex As Exception
                Log(name.Substring(3) & "#C#-1#C#" & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Each message the plug-in sends through the registered callback is raised as a log entry
        ''' as it is, and SCC_OK is returned to the plug-in.
        ''' </summary>
        Private Function TextOut(ByVal display As String, ByVal mesgType As Integer) As Integer
            Log(display)
            Return SCC_OK
        End Function

        Private Sub Log(ByVal text As String)
            ' RaiseEvent does nothing when no handler is attached, and handlers run on the thread
            ' that called Log.
            RaiseEvent LogEvent(text)
        End Sub

    End Class

End Namespace
