' Starts an executable as a new process and finds the top-level window it opens. It also resolves
' a bare file name through the Windows search path, asks the shell for file information about an
' executable, and kills a process by ID. LaunchExe resolves the path with SearchPath and starts
' the process with CreateProcess. It closes the returned handles at once, keeping only the process
' ID, then polls GetWinHandle, which walks the top-level windows and matches each one through
' ProcIDFromWnd. The reported ID can later be passed to TerminateProcess.
#If Not VIEWING Then

Imports System.Runtime.InteropServices

Namespace LaunchEXE

    Public Class cLaunchExe

        ''' <summary>
        ''' Returns the length of the found path in characters, or the required buffer size when
        ''' lpBuffer is too small, and 0 when nothing is found.
        ''' </summary>
        Private Declare Function SearchPath Lib "kernel32" Alias "SearchPathA" (ByVal lpPath As String, ByVal lpFileName As String, ByVal lpExtension As String, ByVal nBufferLength As Integer, ByVal lpBuffer As String, ByVal lpFilePart As String) As Integer
        Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
        Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
        Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
        Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer

        ''' <summary>
        ''' Access rights that TerminateProcess requests together when it opens the target process.
        ''' </summary>
        Private Const SYNCHRONIZE As Integer = &H100000
        Private Const PROCESS_TERMINATE As Integer = &H1
        Private Const WM_CLOSE As Integer = &H10

        Friend Const GW_HWNDNEXT = 2
        ''' <summary>
        ''' STARTUPINFO.dwFlags bits; LaunchExe uses only STARTF_USEPOSITION and
        ''' STARTF_USESHOWWINDOW.
        ''' </summary>
        Friend Const STARTF_USESHOWWINDOW As Integer = &H1
        Friend Const STARTF_USESTDHANDLES As Integer = &H100
        Friend Const STARTF_USEPOSITION As Integer = &H4
        Friend Const STARTF_USESIZE As Integer = &H2

        Friend Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
        Friend Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
        Friend Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwprocessid As Integer) As Integer
        Friend Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

        ''' <summary>
        ''' CreateProcess fills this; LaunchExe keeps only dwProcessID and closes both handles.
        ''' </summary>
        Friend Structure PROCESS_INFORMATION
            Friend hProcess As IntPtr 
            Friend hThread As IntPtr 
            Friend dwProcessID As UInt32 
            Friend dwThreadID As UInt32 
        End Structure

        Private Structure SHFILEINFO
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As Integer
            ''' <summary>
            ''' Fixed-size inline strings of 260 and 80 characters, so the structure matches the
            ''' native layout the shell writes into.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        ''' <summary>
        ''' Fields follow the native STARTUPINFO order because the structure is passed by reference
        ''' and marshaled sequentially. Reordering them would shift every field the API reads.
        ''' </summary>
        Friend Structure STARTUPINFO
            Friend cb As UInt32 
            Friend lpReserved, lpDesktop, lpTitle As String
            Friend dwX, dwY, dwXSize, dwYSize, dwXCountChars As UInt32 
            Friend dwYCountChars, dwFillAttribute, dwFlags As UInt32 
            Friend wShowWindow , cbReserved2 As Short 
            Friend lpReserved2 As IntPtr 
            Friend hStdInput, hStdOutput, hStdError As IntPtr 
        End Structure

        <DllImport("kernel32.dll")>
        Private Shared Function CreateProcess(ByVal lpApplicationName As String,
ByVal lpCommandLine As String, ByVal lpProcessAttributes As IntPtr,
ByVal lpThreadAttributes As IntPtr,
ByVal bInheritHandles As Boolean, ByVal dwCreationFlags As UInt32,
ByVal lpEnvironment As IntPtr, ByVal lpCurrentDirectory As String,
ByRef lpStartupInfo As STARTUPINFO,
ByRef lpProcessInformation As PROCESS_INFORMATION) As Boolean
        End Function

        Friend Shared Function SearchPath(ByVal path As String) As String
            ' Any backslash means the caller already gave a path, so it is returned as is, without
            ' checking that it exists.
            If path.Contains("\") Then Return path

            Dim PtrReturn As Integer = 0
            Dim strBuffer, Extension As String
            Dim File_Part As String = StrDup(IntPtr.Size, Chr(0))
            Extension = Nothing
            strBuffer = StrDup(260, Chr(0))
            PtrReturn = PSP.LaunchEXE.cLaunchExe.SearchPath(Nothing, path, Extension, 260, strBuffer, File_Part)
            ' A result larger than the 260-character buffer is the size needed, so the buffer is
            ' grown to it and the search repeated. For example, a result of 300 gives a
            ' 300-character buffer on the second call.
            If PtrReturn > strBuffer.Length Then
                strBuffer = StrDup(PtrReturn, Chr(0))
                PtrReturn = PSP.LaunchEXE.cLaunchExe.SearchPath(Nothing, path, Extension, strBuffer.Length, strBuffer, File_Part)
            End If
            ' The returned count excludes the terminating null, so the substring drops the
            ' padding. A failed search returns 0 and yields an empty string, which the second
            ' File.Exists check in LaunchExe then rejects.
            Return strBuffer.Substring(0, PtrReturn)
        End Function

        Friend Shared Function isCUI(ByVal path As String) As Boolean
            Dim hSuccess As Integer
            Dim shinfo As SHFILEINFO
            shinfo = New SHFILEINFO()
            ' The result is read from the return value rather than from shinfo. The function is
            ' true only when that value equals the constant compared below.
            hSuccess = CType(SHGetFileInfo(path, 0, shinfo, 0, &H2000), Integer)
            Return (hSuccess = &H4550)
        End Function

        Friend Shared Function LaunchExe(ByVal path As String, ByRef processID As Integer, _
                Optional ByVal visible As Boolean = True) As Integer

            ' A name that is not an existing file gets one more try through SearchPath, so a bare
            ' name found on the search path can still be launched. If neither form exists, the
            ' caller gets 0 for both the handle and processID.
            If Not System.IO.File.Exists(path) Then
                path = SearchPath(path)
                If Not System.IO.File.Exists(path) Then
                    DevComponents.DotNetBar.MessageBoxEx.Show("Path not available. LaunchExe")
                    processID = 0
                    Return 0
                End If
            End If

            Dim handle As Integer

            Dim pInfo As New PROCESS_INFORMATION

            Dim bSuccess As Boolean
            Dim sInfo As New STARTUPINFO

            ' Both branches place the window at (10000, 10000) through STARTF_USEPOSITION. The
            ' hidden branch also sets STARTF_USESHOWWINDOW so that wShowWindow 0 is applied.
            If visible Then
                sInfo.dwFlags = STARTF_USEPOSITION
            Else
                sInfo.dwFlags = CType(STARTF_USEPOSITION Or CType(STARTF_USESHOWWINDOW, UInt32), UInt32)
            End If
            sInfo.dwX = 10000
            sInfo.dwY = 10000
            sInfo.wShowWindow = 0
            bSuccess = CreateProcess(path, Nothing, _
                   IntPtr.Zero, IntPtr.Zero, False, 0, _
                   IntPtr.Zero, Nothing, sInfo, pInfo)

            ' The ID is kept even though both handles are closed right after; only the ID and the
            ' window handle leave this method.
            processID = CType(pInfo.dwProcessID, Integer)
            If bSuccess Then
                CloseHandle(pInfo.hThread)
                CloseHandle(pInfo.hProcess)
            End If
            ' Polls for the process's top-level window up to ten times with 200 ms pauses, about
            ' two seconds at most, because the window may not exist yet when CreateProcess
            ' returns. The result is 0 if none appears.
            For i As Integer = 1 To 10
                handle = GetWinHandle(processID)
                If (handle <> 0) Then
                    Exit For
                End If
                System.Threading.Thread.Sleep(200)
            Next

            Return handle
        End Function

        Friend Shared Function GetWinHandle(ByVal hInstance As Integer) As Integer
            Dim newwind As Integer
            Dim wind As Integer
            ' FindWindow with no class or title returns the first top-level window, and
            ' GW_HWNDNEXT then steps through the rest in z-order.
            wind = FindWindow(Nothing, Nothing)
            Do While wind <> 0
                ' Only parentless windows count, and the first one owned by the given process ID
                ' wins; newwind stays 0 if the walk ends without a match.
                If GetParent(wind) = 0 AndAlso _
                hInstance = ProcIDFromWnd(wind) Then
                    newwind = wind
                    Exit Do
                End If
                wind = GetWindow(wind, GW_HWNDNEXT)
            Loop
            Return newwind
        End Function

        Friend Shared Function ProcIDFromWnd(ByVal hwnd As Integer) As Integer
            Dim idProc As Integer
            ' The process ID comes back through the ByRef argument; the thread ID the function
            ' returns is ignored.
            GetWindowThreadProcessId(hwnd, idProc)
            ProcIDFromWnd = idProc
        End Function

        ''' <summary>
        ''' Shares its name with the Declare above. Calls with two arguments reach the API, while
        ''' this one-argument version wraps it.
        ''' </summary>
        Friend Shared Sub TerminateProcess(ByVal id As Integer)
            Dim RetVal As Integer
            Dim hProc As Integer
            hProc = OpenProcess(SYNCHRONIZE Or PROCESS_TERMINATE, 0, id)
            ' A zero handle means the process could not be opened, so the sub returns without any
            ' notice.
            If hProc = 0 Then
                '"Failed to get a process handle"
                Exit Sub
            End If
            ' The killed process gets exit code 0. The handle is closed whether or not termination
            ' succeeded, and a message box appears only on success.
            RetVal = TerminateProcess(hProc, 0)
            CloseHandle(New IntPtr(hProc))
            If CType(RetVal, Boolean) Then
                'end process
                DevComponents.DotNetBar.MessageBoxEx.Show("Killed Process ID=" & id)
            Else
                'end process failed
            End If
        End Sub


    End Class

End Namespace

#End If
