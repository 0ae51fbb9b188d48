' Holds program-wide state and Win32 helpers for the scripting tools: in-memory XML schema
' buffers, locale and directory settings, a type-library application object, and variant and
' invoke-kind codes. INI values are written through the ANSI kernel32 profile APIs. FullPath
' resolves a bare file name with SearchPath. The module's fields are initialized on first use of
' the module, so creating the type-library object and reading the current culture happen then.
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Drawing
Imports System.Reflection
Imports System.IO
Imports System.DirectoryServices
Imports System.windows.Forms
Imports System.Security.Cryptography

Imports pwk = PSP

<DoNotObfuscate()> _
Module VBSGlobals

    Public xmlSchemaStream As System.IO.MemoryStream

    Public xmlSchemaStreamPID As System.IO.MemoryStream
    Public xmlSchemaStreamIface As System.IO.MemoryStream

    Public Const MAX_SHORT_LEN As Integer = 35

    ''' <summary>
    ''' ANSI declaration that writes into lpReturnedString, so the caller must pass a preallocated
    ''' string such as Space(256) with nSize 256.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32 " Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Long





    ''' <summary>
    ''' The WritePrivateProfileString result is discarded, so a failed write is not reported to the
    ''' caller.
    ''' </summary>
    Public Sub WriteINIString(ByVal sSection As String, ByVal sKey As String, ByVal sContent As String, Optional ByVal sINIFile As String = "")
        Dim lRetVal As Long
        Dim sNullString As String = ""
        If sINIFile = "" Then sINIFile = sNullString
        lRetVal = WritePrivateProfileString(sSection, sKey, sContent, sINIFile)
    End Sub


    Public Declare Function WritePrivateProfileString Lib "kernel32 " Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long

    '************************************************************************
    '*** For Get FullPath of File
    '************************************************************************


    Public Function FullPath(ByVal filename As String) As String
        Dim El As Integer
        Dim FL As Runtime.CompilerServices.StrongBox(Of String)
        Dim l As Integer

        ' A name containing any backslash, even a relative one like a\b.txt, is returned
        ' unchanged; otherwise SearchPath fills a 256-character buffer.
        FL = New Runtime.CompilerServices.StrongBox(Of String)(Space(256))

        If InStr(filename, "\") > 0 Then
            FullPath = filename

        Else
            Dim sBuf As String = FL.Value
            l = SearchPath(vbNullString, filename, "", Len(sBuf), sBuf, vbNullString)
            ' SearchPath returns 0 when nothing is found, giving ""; otherwise it returns the
            ' length written, and Left keeps only that many characters, for example 27, dropping
            ' the space padding.
            If l = 0 Then
                FullPath = ""
            Else
                FullPath = Left(sBuf, l)
            End If

        End If

    End Function
    ''' <summary>
    ''' The empty body is never run; the DllImport call truncates the path in pszPath, with an
    ''' ellipsis, to fit dx pixels in the font selected into hDC.
    ''' </summary>
    <DllImport("shlwapi.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Function PathCompactPath(ByVal hDC As IntPtr, ByVal pszPath As StringBuilder, ByVal dx As Integer) As Boolean

    End Function

    ''' <summary>
    ''' cchMax counts characters including the terminating null, and pszOut must be preallocated to
    ''' at least that size.
    ''' </summary>
    Public Declare Function PathCompactPathEx Lib "shlwapi.dll" Alias "PathCompactPathExA" (ByVal pszOut As String, ByVal pszSrc As String, ByVal cchMax As Integer, ByVal dwFlags As Integer) As Integer

    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Long

    ''' <summary>
    ''' Returns the number of characters copied, excluding the null, or the size needed when the
    ''' buffer is too small.
    ''' </summary>
    Public Declare Function SearchPath Lib "kernel32" Alias "SearchPathA" (ByVal lpPath As String, ByVal lpFileName As String, ByVal lpExtension As String, ByVal nBufferLength As Integer, ByVal lpBuffer As String, ByVal lpFilePart As String) As Integer


#Region "Plesk crap"


    ''' <summary>
    ''' The values follow Visual Basic's VarType codes; 15 and 16 are not used, and byte is 17.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum VarTypes

        vtEmpty = 0

        vtNull = 1

        vtInteger = 2

        vtLong = 3

        vtSingle = 4

        vtDouble = 5

        vtCurrency = 6

        vtDate = 7

        vtString = 8

        vtObject = 9

        vtError = 10

        vtBoolean = 11

        vtVariant = 12

        vtDataAccess = 13

        vtDecimal = 14

        vtByte = 17

    End Enum


    <DoNotObfuscate()> _
    Public Enum InvokeKindEnum

        type_sub = 0

        type_function = 1

        type_prop_rw = 2

        type_prop_rwo = 3

        type_prop_ro = 4

        type_prop_r = 5

        type_prop_w = 6

        type_prop_wo = 7

        type_const = 10

    End Enum
#End Region
    Public resolvedPIDs As New SortedList
    Public currentpid As String = ""

#Region "storage for classes providers_extractor and class info_writer instance "

    Public ti As TLI.TLIApplication = New TLI.TLIApplicationClass()

    ''' <summary>
    ''' Copied once, when the module is initialized; later changes to _cachefolder are not reflected
    ''' here.
    ''' </summary>
    Public DIR_XML As String = _cachefolder
    Public ad_mode As Integer = -1
    Public PERSIST_OBJECT As Boolean = False
    Public localeID As Long = System.Globalization.CultureInfo.CurrentCulture.LCID
    ''' <summary>
    ''' The LCID is written in hex, so a culture with LCID 1033 gives "ms_409".
    ''' </summary>
    Public locale As String = "ms_" & Hex(System.Globalization.CultureInfo.CurrentCulture.LCID)
    Public ad_domain As String = ""
    Public ad_dc As String = ""
    Public g_wmi_iface As String = "ISWbemServicesEx"


#End Region


    Public xmlfilepathname As String = ""


#Region "AD"

    Function GetObjectAD(ByVal path As String, Optional ByVal prefix As String = "LDAP:") As Object

        GetObjectAD = Nothing

    End Function

#End Region
#Region "Create Constants"

    Public dsDataSetIface As DataSet = Nothing


#End Region

End Module
