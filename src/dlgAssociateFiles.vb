' Shows and changes how the program is wired into the Windows shell. This covers two Start menu
' shortcuts, an Open With entry under HKCR\Applications, a "Run with PowerShell" verb on the class
' that .ps1 maps to, and an openPSPlus verb on each listed extension's class. Load reads the
' current state into the check boxes and list rows. It also records that state in _startmenu,
' _openWith, _RunInsert and each row's Tag. On OK, FinalizeSettings compares the controls with
' that recorded state and only creates what was absent or deletes what was present, so it depends
' on Load having run first. Load also rewrites entries that already exist so their commands point
' at the current _launcher path.
Imports System.Windows.Forms
Imports System.Windows
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports System.IO

<DoNotObfuscate()> _
Friend Class dlgAssociateFiles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True when Load found a "Run with PowerShell\Command" key under the .ps1 class.
    ''' FinalizeSettings adds the verb only when this is False and removes it only when this is
    ''' True.
    ''' </summary>
    Private _RunInsert As Boolean
    ''' <summary>
    ''' True when HKCR\Applications\&lt;exe file name&gt; existed at load. It decides whether a
    ''' checked or unchecked CheckBox1 means create, delete or nothing.
    ''' </summary>
    Private _openWith As Boolean
    ''' <summary>
    ''' True when the first shortcut file existed at load. Only _checkpath is tested, and the second
    ''' shortcut is created and deleted together with it.
    ''' </summary>
    Private _startmenu As Boolean
    ''' <summary>
    ''' Start menu shortcut in the current user's Programs folder that targets the running
    ''' executable itself.
    ''' </summary>
    Private _checkpath As String = System.IO.Path.Combine([Environment].GetFolderPath([Environment].SpecialFolder.Programs), "PowerShellPlus.lnk")
    Private _checkpath2 As String = System.IO.Path.Combine([Environment].GetFolderPath([Environment].SpecialFolder.Programs), "PowerShell Editor.lnk")
    ''' <summary>
    ''' Editor executable in the Internal folder beside the running executable. Every shell command
    ''' this dialog writes points here, so FinalizeSettings does nothing when it is missing.
    ''' </summary>
    Private _launcher As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "Internal\PSPEditor.exe")
    ''' <summary>
    ''' File name of the running executable, used as the key name under HKCR\Applications.
    ''' </summary>
    Private _appname As String = System.IO.Path.GetFileName(Application.ExecutablePath)

#Region " Win API "

    ''' <summary>
    ''' Called in Load with UseFileAttributes, so passing just an extension such as ".ps1" returns
    ''' that type's shell icon without a real file. The icon handle comes back in psfi.hIcon and
    ''' must be released with DestroyIcon.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
         ByVal dwFileAttributes As Integer, _
         ByRef psfi As SHFILEINFO, _
         ByVal cbFileInfo As Integer, _
         ByVal uFlags As Integer) As IntPtr

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean


    ''' <summary>
    ''' Load combines these as SHGFI_ICON Or SHGFI_SMALLICON Or UseFileAttributes, which is
    ''' &amp;H100 Or &amp;H1 Or &amp;H10 = &amp;H111.
    ''' </summary>
    Private Const SHGFI_ICON As Int32 = &H100
    Private Const SHGFI_SMALLICON As Int32 = &H1
    Private Const SHGFI_LARGEICON As Int32 = &H0
    Private Const UseFileAttributes As Integer = &H10
    Private Const DisplayName As Integer = &H200
    Private Const TName As Integer = &H400


    ''' <summary>
    ''' The strings are marshalled inline as fixed buffers of 260 and 80 characters, and
    ''' Marshal.SizeOf of this structure is passed as cbFileInfo.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

#End Region

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' FinalizeSettings can return early after showing a message, yet the dialog still closes
        ' with an OK result.
        FinalizeSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Skips FinalizeSettings, so no check box change is applied, although Load has already
        ' refreshed existing entries.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies, in order, the shortcuts, the Open With registration, the Run with PowerShell verb,
    ''' then each list row. A registry error in the middle three steps shows a message and returns,
    ''' so later steps are skipped. A failure removing one list row is reported and the loop goes
    ''' on.
    ''' </summary>
    Private Sub FinalizeSettings()
        If Not System.IO.File.Exists(_launcher) Then
            MessageBoxEx.Show(String.Format("Your installation is incomplete. The file '{0}' is missing.", _launcher), "File missing", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Checked and already present at load means nothing to do here, because Load has already
        ' re-saved both shortcuts.
        If CheckBox2.Checked = True And _startmenu = False Then
            Dim shortcut As Object
            Dim objShortCutShell As Object
            Try
                ' Late-bound WScript.Shell COM object. CreateShortcut builds the link in memory
                ' and Save writes it to disk, and ",0" selects the first icon in the file.
                objShortCutShell = CreateObject("WScript.Shell")
                shortcut = objShortCutShell.CreateShortcut(_checkpath)
                shortcut.TargetPath = Application.ExecutablePath
                shortcut.IconLocation = Application.ExecutablePath + ",0"
                shortcut.Save()

                shortcut = objShortCutShell.CreateShortcut(_checkpath2)
                shortcut.TargetPath = _launcher
                shortcut.IconLocation = _launcher + ",0"
                shortcut.Save()
                objShortCutShell = Nothing

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        ElseIf CheckBox2.Checked = False And _startmenu = True Then
            Try
                ' File.Delete does not throw when the file is already gone, so a shortcut the user
                ' removed by hand does not stop the other deletion.
                File.Delete(_checkpath)
                File.Delete(_checkpath2)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try


        End If

        If CheckBox1.Checked = True And _openWith = False Then

            Dim key As RegistryKey
            Try
                Dim key2 As RegistryKey = Registry.ClassesRoot.OpenSubKey("Applications", True)
                ' CreateSubKey opens or creates the key and is closed at once, and the key is then
                ' reopened writable for the steps below.
                key2.CreateSubKey(_appname).Close()
                key2.Close()
                key = Registry.ClassesRoot.OpenSubKey("Applications\" & _appname, True)

                Dim subkey As RegistryKey
                ' Opened read-only just to test whether Shell exists, and created when it does
                ' not.
                subkey = key.OpenSubKey("Shell")
                If subkey Is Nothing Then
                    subkey = key.CreateSubKey("Shell")
                End If
                subkey.Close()
                subkey = Nothing
                Dim subkey2 As RegistryKey
                ' CreateSubKey creates any missing intermediate keys. The default value set next
                ' is the menu caption.
                subkey2 = key.CreateSubKey("Shell\openPSPlus", RegistryKeyPermissionCheck.ReadWriteSubTree)
                subkey2.SetValue("", My.Resources.Messages.Context1)
                subkey2.Close()

                subkey2 = key.CreateSubKey("Shell\openPSPlus\command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                ' Command is the quoted launcher path followed by "%L", which the shell replaces
                ' with the long path of the chosen file.
                subkey2.SetValue("", """" & _launcher & """ ""%L""")
                subkey2.Close()

                key.Close()
            Catch ex As Exception
                MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
        ElseIf CheckBox1.Checked = False And _openWith = True Then

            Dim key As RegistryKey
            Try
                key = Registry.ClassesRoot.OpenSubKey("Applications", True)
                ' Removes the whole registration made above, verbs included.
                key.DeleteSubKeyTree(_appname)
                key.Close()
            Catch ex As Exception
                MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
        End If

        If CheckBox3.Checked = True Then

            Dim key As RegistryKey
            Try
                If _RunInsert = False Then
                    key = Registry.ClassesRoot.OpenSubKey(".ps1", True)
                    If Not key Is Nothing Then
                        ' The default value of HKCR\.ps1 names the class key where the verb is
                        ' placed.
                        Dim txt As String = key.GetValue("")
                        key.Close()
                        key = Registry.ClassesRoot.OpenSubKey(txt, True)

                        Dim subkey As RegistryKey
                        subkey = key.OpenSubKey("Shell")
                        If subkey Is Nothing Then
                            subkey = key.CreateSubKey("Shell")
                        End If
                        subkey.Close()
                        subkey = Nothing

                        Dim subkey2 As RegistryKey
                        subkey2 = key.CreateSubKey("Shell\Run with PowerShell", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        subkey2.SetValue("", My.Resources.Messages.Context2)
                        subkey2.Close()

                        subkey2 = key.CreateSubKey("Shell\Run with PowerShell\command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        ' Runs powershell.exe from the System folder as:
                        ' "<System>\WindowsPowerShell\v1.0\powershell.exe" "-file" "%1".
                        subkey2.SetValue("", """" & System.IO.Path.Combine([Environment].GetFolderPath([Environment].SpecialFolder.System), "WindowsPowerShell\v1.0\powershell.exe") & """ ""-file"" ""%1""")
                        subkey2.Close()
                        key.Close()

                    End If
                End If
            Catch ex As Exception
                MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
        Else
            Dim key As RegistryKey
            Try
                If _RunInsert Then
                    ' Read-only here because only the default value is read. The class key itself
                    ' is opened writable for the deletion.
                    key = Registry.ClassesRoot.OpenSubKey(".ps1", False)
                    If Not key Is Nothing Then
                        Dim txt As String = key.GetValue("")
                        key.Close()
                        key = Registry.ClassesRoot.OpenSubKey(txt, True)

                        key.DeleteSubKeyTree("Shell\Run with PowerShell")

                        key.Close()

                    End If
                End If
            Catch ex As Exception
                MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
        End If
        ' Each Tag is "<class key name>;<0 or 1>" from Load. For example, "SomeClass;1" splits
        ' into t(0) = "SomeClass" and t(1) = "1", meaning the verb existed at load.
        For Each item As ListViewItem In ListView1.Items
            Dim t As String() = CType(item.Tag.split(";"), String())
            If item.Checked Then
                ' Checked with "0" adds the verb, and checked with "1" needs no change.
                If t(1) = "0" Then

                    Dim key As RegistryKey
                    Try
                        key = Registry.ClassesRoot.OpenSubKey(t(0), True)

                        Dim subkey As RegistryKey
                        subkey = key.OpenSubKey("Shell")
                        If subkey Is Nothing Then
                            subkey = key.CreateSubKey("Shell")
                        End If
                        subkey.Close()
                        subkey = Nothing
                        Dim subkey2 As RegistryKey
                        subkey2 = key.CreateSubKey("Shell\openPSPlus", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        subkey2.SetValue("", My.Resources.Messages.Context1)
                        subkey2.Close()

                        subkey2 = key.CreateSubKey("Shell\openPSPlus\command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        subkey2.SetValue("", """" & _launcher & """ ""%L""")
                        subkey2.Close()

                        ' For classes whose name contains this string, the plain open verb is also
                        ' pointed at the launcher, so opening the file uses the editor too.
                        If t(0).Contains("PowerShellPlus.Application") Then
                            Dim subkey3 As RegistryKey
                            subkey3 = key.CreateSubKey("Shell\open", RegistryKeyPermissionCheck.ReadWriteSubTree)
                            subkey3.SetValue("", "")
                            subkey3.Close()


                            subkey3 = key.CreateSubKey("Shell\open\command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                            subkey3.SetValue("", """" & _launcher & """ ""%L""")
                            subkey3.Close()
                        End If

                        key.Close()
                    Catch ex As Exception
                        MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End Try
                End If
            Else
                ' Unchecked with "1" removes the verb. Each DeleteSubKeyTree has its own empty
                ' Catch so that a missing subtree does not skip the next deletion.
                If t(1) = "1" Then

                    Dim key As RegistryKey
                    Try
                        key = Registry.ClassesRoot.OpenSubKey(t(0), True)
                        Try
                            key.DeleteSubKeyTree("Shell\openPSPlus")
                        Catch
                        End Try

                        If t(0).Contains("PowerShellPlus.Application") Then
                            Try
                                ' Registry key names are case-insensitive, so this is the same key
                                ' that "Shell\open" created above.
                                key.DeleteSubKeyTree("Shell\Open")
                            Catch
                            End Try
                        End If


                        key.Close()
                    Catch ex As Exception
                        ' No Return here, unlike the other handlers, so the remaining rows are
                        ' still processed.
                        MessageBoxEx.Show(String.Format("Unable to access registry: {0}.", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets each check box and its matching flag from the registry and the file system, and fills
    ''' ListView1 with one row per extension that has a class key. It also rewrites existing
    ''' commands to the current _launcher path. One outer Try covers everything, so an exception is
    ''' logged and stops any rows not yet added.
    ''' </summary>
    Private Sub DlgAssociateFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ext As String() = Split(".ps1;.psm1;.psd1;.txt;.xml;.html;.cs;.vb;.snippet", ";")
        Dim ret As IntPtr
        ' Image index for the next row. It is declared as Object, so count += 1 is late-bound. It
        ' is incremented only when a row and its icon are both added, so the index stays equal to
        ' the position of that row's image in ImageList1.
        Dim count As Object = 0
        Dim shinfo As New SHFILEINFO


        Try
            Dim key2 As RegistryKey
            'System level

            If System.IO.File.Exists(_checkpath) Then

                ' Both shortcuts are saved again so they target the current executable and
                ' launcher paths.
                CheckBox2.Checked = True
                _startmenu = True
                Dim shortcut As Object
                Dim objShortCutShell As Object
                Try
                    objShortCutShell = CreateObject("WScript.Shell")
                    shortcut = objShortCutShell.CreateShortcut(_checkpath)
                    shortcut.TargetPath = Application.ExecutablePath
                    shortcut.IconLocation = Application.ExecutablePath + ",0"
                    shortcut.Save()

                    shortcut = objShortCutShell.CreateShortcut(_checkpath2)
                    shortcut.TargetPath = _launcher
                    shortcut.IconLocation = _launcher + ",0"
                    shortcut.Save()
                    objShortCutShell = Nothing

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            Else
                CheckBox2.Checked = False
                _startmenu = False
            End If

            Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey("Applications\" & System.IO.Path.GetFileName(Application.ExecutablePath), False)

            If key Is Nothing Then
                CheckBox1.Checked = False
                _openWith = False
            Else
                CheckBox1.Checked = True
                _openWith = True
                key.Close()
                Try
                    ' Registration exists, so its command is rewritten to the current _launcher.
                    key2 = Registry.ClassesRoot.OpenSubKey("Applications\" & _appname, True)
                    Dim subkey2 As RegistryKey
                    subkey2 = key2.CreateSubKey("Shell\openPSPlus\command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                    subkey2.SetValue("", """" & _launcher & """ ""%L""")
                    subkey2.Close()

                    key2.Close()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            End If

            ' When .ps1 has no key, CheckBox3 and _RunInsert keep their existing values.
            key = Registry.ClassesRoot.OpenSubKey(".ps1", False)
            If Not key Is Nothing Then
                Dim txt As String = key.GetValue("")
                key.Close()
                Dim key3 As RegistryKey
                ' The verb counts as present only when its Command subkey exists.
                key3 = Registry.ClassesRoot.OpenSubKey(txt & "\Shell\Run with PowerShell\Command", False)
                If Not key3 Is Nothing Then
                    key3.Close()
                    CheckBox3.Checked = True
                    _RunInsert = True
                Else
                    CheckBox3.Checked = False
                    _RunInsert = False
                End If
            End If

            For Each stext As String In ext

                Dim key4 As RegistryKey
                key4 = Registry.ClassesRoot.OpenSubKey(stext, False)
                If Not key4 Is Nothing Then

                    ' The extension's default value names its class key (txt2). That class key's
                    ' default value (txt3) is the description shown in the second column.
                    Dim txt2 As String = key4.GetValue("")
                    key4.Close()
                    Dim key5 As RegistryKey
                    key5 = Registry.ClassesRoot.OpenSubKey(txt2, False)
                    If Not key5 Is Nothing Then

                        Dim txt3 As String = key5.GetValue("")
                        ' GetValue returns Nothing for a missing value, and a VB string comparison
                        ' treats Nothing as "", so these fallbacks also cover an absent
                        ' description.
                        If txt3 = "" And stext = ".ps1" Then txt3 = "Windows PowerShell Script"
                        If txt3 = "" And stext = ".psm1" Then txt3 = "Windows PowerShell Module"
                        If txt3 = "" And stext = ".psd1" Then txt3 = "Windows PowerShell Module Manifest"
                        ret = SHGetFileInfo(stext, 0, shinfo, Marshal.SizeOf(shinfo), SHGFI_ICON Or SHGFI_SMALLICON Or UseFileAttributes)

                        Dim icon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(shinfo.hIcon)

                        Me.ImageList1.Images.Add(icon)
                        ' The handle is released after the icon has been added to the image list,
                        ' and shinfo is reused on the next pass.
                        DestroyIcon(shinfo.hIcon)

                        Dim item As ListViewItem = Me.ListView1.Items.Add(stext, count)
                        item.SubItems.Add(txt3)
                        Dim subkey As RegistryKey
                        ' An existing openPSPlus verb marks the row checked with Tag ";1", and its
                        ' command is refreshed to _launcher.
                        subkey = key5.OpenSubKey("shell\openPSPlus", False)
                        If Not subkey Is Nothing Then
                            subkey.Close()
                            item.Checked = True
                            item.Tag = txt2 & ";1"
                            Try
                                subkey = key5.OpenSubKey("shell\openPSPlus\command", True)
                                subkey.SetValue("", """" & _launcher & """ ""%L""")
                                subkey.Close()
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                        ElseIf (stext = ".ps1" Or stext = ".psm1") AndAlso txt2.Contains("PowerShellPlus.Application") Then
                            Dim subkey3 As RegistryKey
                            subkey3 = key5.OpenSubKey("shell\Open", False)
                            If Not subkey3 Is Nothing Then
                                subkey3.Close()

                                item.Checked = True
                                item.Tag = txt2 & ";1"
                            Else
                                item.Checked = False
                                item.Tag = txt2 & ";0"
                            End If
                        Else
                            item.Checked = False
                            item.Tag = txt2 & ";0"
                        End If


                        key5.Close()

                        ' Only reached when a row was added, keeping image indexes in step with
                        ' rows.
                        count += 1
                    End If
                End If

            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
End Class
