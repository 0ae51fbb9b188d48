' Stand-in for the "WScript.Shell" COM object: its shortcuts are written as Windows shell link (.lnk) files.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace WScript

    <ProgId("WScript.Shell")>
    Public Class WshShell

        Public Function CreateShortcut(ByVal pathLink As String) As WshShortcut
            Return New WshShortcut(pathLink)
        End Function

    End Class

    Public Class WshShortcut

        Private ReadOnly _fullName As String

        Friend Sub New(ByVal pathLink As String)
            _fullName = pathLink
        End Sub

        Public Property TargetPath As String = ""

        ''' <summary>"file,index", as the shell writes it.</summary>
        Public Property IconLocation As String = ""

        ''' <summary>Writes the link file: header, target path (LinkInfo) and icon location.</summary>
        Public Sub Save()
            Dim iconFile As String = IconLocation
            Dim iconIndex As Integer = 0
            Dim comma As Integer = IconLocation.LastIndexOf(","c)
            If comma >= 0 AndAlso Integer.TryParse(IconLocation.Substring(comma + 1), iconIndex) Then iconFile = IconLocation.Substring(0, comma)

            Const HasLinkInfo As Integer = &H2, HasIconLocation As Integer = &H40, IsUnicode As Integer = &H80
            Dim flags As Integer = HasLinkInfo Or IsUnicode
            If iconFile <> "" Then flags = flags Or HasIconLocation

            Dim dir As String = Path.GetDirectoryName(_fullName)
            If dir <> "" Then Directory.CreateDirectory(dir)
            Using w As New BinaryWriter(File.Create(_fullName))
                ' ShellLinkHeader (76 bytes)
                w.Write(&H4C)
                w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
                w.Write(flags)
                w.Write(0)                  ' file attributes
                w.Write(0L) : w.Write(0L) : w.Write(0L) ' creation, access, write times
                w.Write(0)                  ' file size
                w.Write(iconIndex)
                w.Write(1)                  ' SW_SHOWNORMAL
                w.Write(CShort(0)) : w.Write(CShort(0)) : w.Write(0) : w.Write(0)

                ' LinkInfo with a VolumeID and the local base path
                Dim basePath As Byte() = Encoding.Default.GetBytes(TargetPath & ChrW(0))
                Const headerSize As Integer = &H1C, volumeIdSize As Integer = &H11
                Dim size As Integer = headerSize + volumeIdSize + basePath.Length + 1
                w.Write(size)
                w.Write(headerSize)
                w.Write(1)                                  ' VolumeIDAndLocalBasePath
                w.Write(headerSize)                         ' VolumeID offset
                w.Write(headerSize + volumeIdSize)          ' LocalBasePath offset
                w.Write(0)                                  ' no network path
                w.Write(headerSize + volumeIdSize + basePath.Length) ' CommonPathSuffix offset
                w.Write(volumeIdSize) : w.Write(3) : w.Write(0) : w.Write(&H10) : w.Write(CByte(0)) ' fixed drive, empty label
                w.Write(basePath)
                w.Write(CByte(0))                           ' empty CommonPathSuffix

                If iconFile <> "" Then
                    w.Write(CShort(iconFile.Length))
                    w.Write(Encoding.Unicode.GetBytes(iconFile))
                End If

                w.Write(0)                                  ' TerminalBlock
            End Using
        End Sub

    End Class

End Namespace
