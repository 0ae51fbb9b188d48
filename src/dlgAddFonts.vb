' Lists installed fixed-pitch fonts and lets the user add one to, or remove one from, the
' console's TrueType font list in the local-machine registry. On load, EnumFonts fills _list
' (lowercased face to registry value name) and _keylist (value names in use); isMono then filters
' the installed families, and already registered faces get image 0. Selecting an item sets Button1
' to install (Tag 2) or uninstall (Tag 1); clicking it runs AddSelection, which needs
' administrator rights, and then closes the dialog. GetValueName relies on _keylist having been
' filled first.
Imports System
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports System.Security.Principal

Friend Class dlgAddFonts

    ''' <summary>
    ''' Character-set code GDI reports in lfCharSet for symbol fonts.
    ''' </summary>
    Private Const SYMBOL_CHARSET As Integer = 2

    ''' <summary>
    ''' Managed mirror of the Win32 LOGFONT structure, declared as a class so Font.ToLogFont fills
    ''' it in place; field order and the 32-character face name must match the native layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Class LOGFONT
        Public lfHeight As Int32
        Public lfWidth As Int32
        Public lfEscapement As Int32
        Public lfOrientation As Int32
        Public lfWeight As Int32
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As Byte
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> _
        Public lfFaceName As String
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Value names already taken under the console font key; entries stay after an uninstall, so a
    ''' deleted name is not handed out again while the dialog is open.
    ''' </summary>
    Private _keylist As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Lookups always go through ToLower, so case differences between list text and registry data
    ''' do not matter.
    ''' </summary>
    Private _list As Dictionary(Of String, String)
    ''' <summary>
    ''' Relative to HKEY_LOCAL_MACHINE; writing here needs administrator rights, which AddSelection
    ''' checks first.
    ''' </summary>
    Private _KeyToRegFonts As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Console\TrueTypeFont"
    
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim IFC As New InstalledFontCollection
        
        ' Must run before the loop, since each item's image is decided from _list.
        _list = EnumFonts

        ListView1.SuspendLayout()
        For Each f As FontFamily In IFC.Families

            If isMono(f) Then

                Dim li As ListViewItem = ListView1.Items.Add(f.Name)

                Dim l As New LOGFONT
                ' Each item is drawn in its own face at 10 points, so the list previews the font.
                li.Font = New Font(f.Name, 10)
                li.Font.ToLogFont(l)
                ' For example, a family named "Mono A" matches the key "mono a" and gets image 0,
                ' marking it as registered; -1 shows no image.
                If _list.ContainsKey(f.Name.ToLower) Then
                    li.ImageIndex = 0
                Else
                    li.ImageIndex = -1
                End If
            End If
        Next
        ListView1.SelectedItems.Clear()
        ListView1.ResumeLayout()
        ' Items(0) fails if no installed family passed isMono.
        ListView1.Items(0).Selected = True
        ListView1.Focus()
    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
    

    ''' <summary>
    ''' Treats a family as fixed-pitch when "W" and "!" measure the same width at 10 points;
    ''' families without a regular style, and symbol-charset fonts, return False.
    ''' </summary>
    Public Function isMono(ByVal f As FontFamily) As Boolean
        ' A Graphics is created and disposed on each call, so load makes one per installed family.
        Dim g As Graphics = Me.CreateGraphics
        Dim ret As Boolean = False
        
        If f.IsStyleAvailable(System.Drawing.FontStyle.Regular) Then
            Dim font As Font = New Font(f.Name, 10)
            If Not IsSymbolFont(font) Then
                Dim size As SizeF = g.MeasureString("W", font)
                ret = (size.Width = g.MeasureString("!", font).Width)
            End If
            font.Dispose()
        End If
        g.Dispose()

        Return ret
    End Function

    Private Sub ShowSample()
        Dim fs As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        Dim sz As Single = 8
        Dim fnt As String = "Times New Roman"

        Dim font As Font = New Font(fnt, sz, fs)
        
        Try
            sz = 30
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + ControlChars.NewLine + ex.Source + ControlChars.NewLine + ex.StackTrace)
        End Try

        If ListView1.SelectedItems.Count <> 0 Then
            fnt = ListView1.SelectedItems(0).Text
        End If
        For Each li As ListViewItem In ListView1.Items
            If li.Selected Then
                fnt = li.Text : Exit For
            End If
        Next
        ListView1.Focus()

    End Sub
   
    ''' <summary>
    ''' Any exception from ToLogFont is swallowed and res keeps its default False, so an
    ''' unconvertible font counts as non-symbol and isMono goes on to measure it.
    ''' </summary>
    Friend Shared Function IsSymbolFont(ByVal font As Font) As Boolean
        Dim res As Boolean
        Try
            Dim fnt As New LOGFONT
            font.ToLogFont(fnt)
            res = fnt.lfCharSet = SYMBOL_CHARSET
        Catch
        End Try
        Return res
    End Function

    ''' <summary>
    ''' The local _list shadows the field and is returned for Form1_Load to assign, while value
    ''' names go straight into the field _keylist.
    ''' </summary>
    Public Function EnumFonts() As Dictionary(Of String, String)
        Dim _list As New Dictionary(Of String, String)
        Dim regkey As RegistryKey = Nothing

        Try
            regkey = Registry.LocalMachine.OpenSubKey(_KeyToRegFonts, False)

            Dim ValueName As String
            Dim DataValue As String
            Dim ArrStr() As String
            If Not regkey Is Nothing Then
                For Each ValueName In regkey.GetValueNames
                    ' Extract the name of the font and its Value.
                    ' If the value is of type string array, then take the first string in the array.
                    DataValue = "*"
                    ' DataValue was preset to "*", so a value of another type, or an empty string
                    ' array, falls through to the skip below.
                    If TypeOf regkey.GetValue(ValueName) Is String() Then
                        ArrStr = regkey.GetValue(ValueName)
                        If ArrStr.Length > 0 Then
                            DataValue = ArrStr(0)
                        End If
                    ElseIf TypeOf regkey.GetValue(ValueName) Is String Then
                        DataValue = CStr(regkey.GetValue(ValueName))
                    End If

                    If Not DataValue.StartsWith("*") Then
                        ' Add throws on a duplicate lowercased face; the Catch below logs it and
                        ' stops reading, returning the entries collected so far.
                        _list.Add(DataValue.ToLower, ValueName)
                        _keylist.Add(ValueName, True)
                    End If
                Next
                regkey.Close()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + ControlChars.NewLine + ex.Source + ControlChars.NewLine + ex.StackTrace)
        Finally
            ' Releases the key when reading throws before the Close above.
            If regkey IsNot Nothing Then regkey.Close()
        End Try
        Return _list
    End Function

    ''' <summary>
    ''' With nothing selected the button keeps its previous text and tag.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count <> 0 Then
            If ListView1.SelectedItems(0).ImageIndex = 0 Then
                Button1.Text = "Uninstall"
                Button1.Tag = 1
            Else
                Button1.Text = "Install"
                Button1.Tag = 2
            End If
        End If
    End Sub

    Private Sub txtSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListView1.Focus()
    End Sub
    
    ''' <summary>
    ''' Without administrator rights nothing is written; answering Yes sets DialogResult to Retry
    ''' before closing so the caller can act on it.
    ''' </summary>
    Private Sub AddSelection()
        If Not isAdmin() Then
            If MessageBoxEx.Show("To add or remove fonts to the console, you require Administrator privileges which you do not have." + ControlChars.NewLine + "Please launch PowerShellPlus with Administrator privileges and try again." + ControlChars.NewLine + ControlChars.NewLine + "Do you want to do that right now?", "Administrative Privileges Required", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Me.DialogResult = DialogResult.Retry
                Me.Close()
                Exit Sub
            End If
            Exit Sub
        End If

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If Button1.Tag = 2 Then
            Dim fontface As String = ListView1.SelectedItems(0).Text
            Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey(_KeyToRegFonts, True)
            ' The value name is reserved in _keylist, and the face text becomes the value data,
            ' matching what EnumFonts reads back.
            Dim keytoadd As String = GetValueName()
            If keytoadd = "" Then
                regkey.Close()
                Exit Sub
            End If

            regkey.SetValue(keytoadd, fontface)
            regkey.Close()
            ListView1.SelectedItems(0).ImageIndex = 0

            If Not _list.ContainsKey(fontface.ToLower) Then
                _list.Add(fontface.ToLower, keytoadd)
            End If
            Button1.Text = "Uninstall Selected"
            Button1.Tag = 1
        ElseIf Button1.Tag = 1 Then
            Dim fontface As String = ListView1.SelectedItems(0).Text
            Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey(_KeyToRegFonts, True)
            If Not _list.ContainsKey(fontface.ToLower) Then Exit Sub
            ' Uninstall deletes the registry value recorded for the face in _list; the _list entry
            ' itself stays.
            Dim keytoremove As String = _list(fontface.ToLower)
            If keytoremove = "" Then
                regkey.Close()
                Exit Sub
            End If

            regkey.DeleteValue(keytoremove)
            regkey.Close()
            ListView1.SelectedItems(0).ImageIndex = -1
            Button1.Text = "Install Selected"
            Button1.Tag = 2
        End If
        ListView1.Refresh()

    End Sub

    ''' <summary>
    ''' Tries names made only of zeros, one character longer each round, up to 255 zeros, and
    ''' reserves the first absent from _keylist. Example: with "0" and "00" taken, the third round
    ''' returns "000". An empty result makes AddSelection stop.
    ''' </summary>
    Public Function GetValueName() As String
        Dim _name As String = ""
        For c As Integer = 1 To 255
            _name += "0"
            If Not _keylist.ContainsKey(_name) Then
                _keylist.Add(_name, True)
                Return _name
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Checks the current Windows identity for the built-in Administrators role.
    ''' </summary>
    Private Function isAdmin() As Boolean
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent
        Dim principal As New WindowsPrincipal(identity)
        isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator)
        principal = Nothing
        identity = Nothing
    End Function
   
    ''' <summary>
    ''' The dialog closes after every click, whether the change was made, refused or skipped.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AddSelection()
        Me.Close()
    End Sub
End Class
