Imports System.Runtime.InteropServices

Module GlobalData
    ''' <summary>
    ''' Win32 action codes for SystemParametersInfo. The calls below pass 0 for fWinIni, so a change
    ''' is not written to the user profile.
    ''' </summary>
    Public Const SPI_GETFONTSMOOTHING As Integer = 74
    Public Const SPI_SETFONTSMOOTHING As Integer = 75
    Public Const SPIF_UPDATEINIFILE As Integer = 1

    Public _formwidth As Integer
    Public _formheight As Integer
    Public _panelhwnd As Integer
    Public _consolehwnd As Integer
    Public _formhwnd As Integer 'handle for form
    <DllImport("user32", EntryPoint:="SystemParametersInfo", _
        CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function SystemParametersInfo(ByVal uiAction As UInteger, _
                                         ByVal uiParam As UInteger, ByRef pvParam As UInteger, _
                                         ByVal fWinIni As UInteger) As Boolean

    End Function

    Friend _debuggingOn As Boolean = False
    Friend _SkipReplaceQuote As Boolean = False
    Friend logfilename As String = ""
    Friend instanceHelper As New Hashtable
    Public _previewMoved As Boolean = False
    Public _editorleft As Integer = -32768
    Public _executionpolicyrequest As String = ""
    Public _updateTabexpansionDatabase As Boolean = False

    ''' <summary>
    ''' Deletes every file recorded by GetTempScriptName. Files already gone are skipped, and a
    ''' failed delete is logged without stopping the loop. Entries stay in _usedscriptnames, so a
    ''' later call tries them again.
    ''' </summary>
    Public Sub CleanTempScripts()
        CLog.WriteLog("Start cleaning")
        Try
            For Each tempscript As String In _usedscriptnames.Keys
                If IO.File.Exists(tempscript) Then
                    Try
                        CLog.WriteLog("Cleaning " & tempscript)
                        IO.File.Delete(tempscript)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try

                End If

            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        CLog.WriteLog("Done cleaning")
    End Sub

    Public Function CheckQuickClick(ByVal editor As ActiproSoftware.SyntaxEditor.SyntaxEditor) As Boolean
        ' A Tag of Nothing counts as not QuickClick; otherwise only whether its text starts with ~
        ' decides.
        If editor.Document.Tag IsNot Nothing AndAlso editor.Document.Tag.ToString.StartsWith("~") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Holds the scripts that were run without saving to temp path for easy cleanup
    ''' </summary>
    ''' <remarks></remarks>
    Public _usedscriptnames As New Dictionary(Of String, String)
    ''' <summary>
    ''' Supply a temp file name with the given extension that is not in use yet
    ''' </summary>
    ''' <param name="tabname"></param>
    ''' <param name="extension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTempScriptName(ByVal tabname As String, Optional ByVal extension As String = ".ps1") As String
        ' Counts up from 1 under %TEMP% and takes the first name not on disk. If names ending
        ' 1.ps1 and 2.ps1 exist, the result ends in 3.ps1.
        Dim start As Integer = 1
        Dim temp As String = ""
        Do
            temp = System.IO.Path.Combine(System.IO.Path.GetTempPath(), My.Resources.Messages.Untitledtxt3 & CStr(start) & extension)
            start += 1
        Loop While IO.File.Exists(temp)
        ' Add throws if the path is already registered. The file must therefore exist on disk
        ' before the next call, or the same name comes back.
        _usedscriptnames.Add(temp, tabname)
        Return temp
    End Function

    '''<summary>
    ''' Query to find out whether text smoothing is enabled
    ''' </summary>
    ''' <returns>True is smoothing is enabled; false otherwise.</returns>
    Public Function GetFontSmoothing() As Boolean
        Dim uiParam As Integer
        'The SystemParametersInfo function uses a parm and returns result in the same space, and .Net really doesn't handle this very well
        SystemParametersInfo(SPI_GETFONTSMOOTHING, 0, uiParam, 0)

        ' Any nonzero value means smoothing is on.
        If uiParam > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns off font smoothing so tooltips don't look so rediculous when used over red/green
    ''' </summary>
    Public Sub DisableFontSmoothing()
        Dim uiParam As Integer
        ' For SPI_SETFONTSMOOTHING the second argument is the new state: 0 here turns it off, and
        ' EnableFontSmoothing passes 1.
        SystemParametersInfo(SPI_SETFONTSMOOTHING, 0, uiParam, 0)
    End Sub

    ''' <summary>
    ''' Turns on font smoothing as it was when we started execution
    ''' </summary>
    Public Sub EnableFontSmoothing()
        Dim uiParam As Integer
        SystemParametersInfo(SPI_SETFONTSMOOTHING, 1, uiParam, 0)
    End Sub


    ''' <summary>
    ''' TestPathPermission results: 0 missing or unreadable, 1 readable but not writable, 2 usable.
    ''' </summary>
    Public Enum AutoSaveError
        UndefinedError = 0
        ReadOnlyError = 1
        NoError = 2
    End Enum

    Public Function TestPathPermission(ByVal path As String) As Integer
        ' A blank or whitespace path counts as no error. A Nothing path throws here, outside the
        ' Try.
        If path.Trim.Length = 0 Then Return AutoSaveError.NoError


        Try
            ' Listing first separates a missing or unreadable folder (UndefinedError) from one
            ' that reads but cannot be written (ReadOnlyError).
            If (IO.Directory.Exists(path)) Then
                Dim di As New IO.DirectoryInfo(path)
                di.GetFiles()
            Else
                Return AutoSaveError.UndefinedError
            End If
        Catch ex As Exception
            Return AutoSaveError.UndefinedError
        End Try
        Try
            If Not PermissionCheck.PermissionChecker.hasWritePermission(path) Then
                Return AutoSaveError.ReadOnlyError
            End If
        Catch ex As Exception
            Return AutoSaveError.ReadOnlyError
        End Try
        Return AutoSaveError.NoError
    End Function

    Public Function DetectEncoding(ByVal filename As String) As Text.Encoding
        ' A missing file, an unseekable stream or any read error all leave the system ANSI code
        ' page.
        Dim encoding As Text.Encoding = Text.Encoding.Default
        Try
            If IO.File.Exists(filename) Then
                Dim psource As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
                Dim bom As Byte()
                If psource.CanSeek Then


                    ReDim bom(4)
                    psource.Read(bom, 0, 4)
                    '00 00 FE FF 	UTF-32, big-endian
                    '    FF FE 00 00 	UTF-32, little-endian 
                    'EF BB BF -UTF-8
                    'FE FF -   UTF-16, big-endian
                    'FF FE - UTF-16, little-endian
                    '2B 2F 76 - UTF-7
                    If (bom(0) = &H0 And bom(1) = &H0 And bom(2) = &HFE And bom(3) = &HFF) Or (bom(0) = &HFF And bom(1) = &HFE And bom(2) = &H0 And bom(3) = &H0) Then
                        encoding = If(bom(0) = &H0, New Text.UTF32Encoding(True, True), Text.Encoding.UTF32)
                    ElseIf (bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF) Then
                        encoding = Text.Encoding.UTF8
                    ElseIf (bom(0) = &H2B And bom(1) = &H2F And bom(2) = &H76) Then
                        encoding = Text.Encoding.UTF7
                    ElseIf (bom(0) = &HFF And bom(1) = &HFE) Then
                        encoding = Text.Encoding.Unicode
                    ElseIf (bom(0) = &HFE And bom(1) = &HFF) Then
                        encoding = Text.Encoding.BigEndianUnicode
                    Else
                        encoding = Text.Encoding.Default 'default to ansi
                    End If
                Else
                    encoding = Text.Encoding.Default
                End If
                If psource IsNot Nothing Then
                    psource.Close()
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return encoding
    End Function
End Module
