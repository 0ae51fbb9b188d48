Imports System.Runtime.InteropServices

''' <summary>
''' Gets the shell icon of a file or folder for the completion and context menu lists. On Windows
''' the shell is asked (SHGetFileInfo); elsewhere a file gets the icon associated with it and a
''' folder gets none. ShellIcon stays Nothing when no icon can be had, and callers then keep their
''' own "file" or "folder" image.
''' </summary>
Friend Class FileIcon

    <Flags()> _
    Friend Enum SHGetFileInfoConstants As Integer
        SHGFI_LARGEICON = &H0
        SHGFI_SMALLICON = &H1
        SHGFI_ICON = &H100
    End Enum

#Region " Win API "

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
         ByVal dwFileAttributes As Integer, _
         ByRef psfi As SHFILEINFO, _
         ByVal cbFileInfo As Integer, _
         ByVal uFlags As Integer) As IntPtr

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

#End Region

    Private _fileName As String
    Private _flags As SHGetFileInfoConstants = SHGetFileInfoConstants.SHGFI_ICON
    Private _shellIcon As Icon = Nothing

    Friend Sub New(ByVal fileName As String)
        _fileName = fileName
    End Sub

    Friend Property Flags() As SHGetFileInfoConstants
        Get
            Return _flags
        End Get
        Set(ByVal value As SHGetFileInfoConstants)
            _flags = value
        End Set
    End Property

    Friend ReadOnly Property ShellIcon() As Icon
        Get
            Return _shellIcon
        End Get
    End Property

    ''' <summary>
    ''' Fetches the icon for the path and Flags. SHGFI_SMALLICON gives a 16 x 16 icon.
    ''' </summary>
    Friend Sub GetInfo()
        _shellIcon = Nothing
        Dim small As Boolean = (_flags And SHGetFileInfoConstants.SHGFI_SMALLICON) = SHGetFileInfoConstants.SHGFI_SMALLICON
        Try
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Dim info As New SHFILEINFO
                SHGetFileInfo(_fileName, 0, info, Marshal.SizeOf(info), _flags Or SHGetFileInfoConstants.SHGFI_ICON)
                If info.hIcon <> IntPtr.Zero Then
                    _shellIcon = CType(Icon.FromHandle(info.hIcon).Clone, Icon)
                    DestroyIcon(info.hIcon)
                End If
            ElseIf IO.File.Exists(_fileName) Then
                Dim associated As Icon = Icon.ExtractAssociatedIcon(_fileName)
                If associated IsNot Nothing AndAlso small Then
                    _shellIcon = New Icon(associated, 16, 16)
                Else
                    _shellIcon = associated
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
End Class
