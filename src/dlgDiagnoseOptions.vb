''' <summary>
''' Lets the user reset parts of the application's saved state and choose startup diagnostics, all
''' applied only when OK is pressed. The OK handler deletes persisted settings files from the
''' settings folder. It deletes either every known file after a Yes/No confirmation or only the
''' files whose check boxes are ticked. It then removes single code-completion cache files, or wipes
''' and recreates the cache and manual-page folders. Next it sets shared flags and writes or removes
''' an STA default value under the current user's registry. The load handler and the CheckBoxMTM
''' handler keep the STA/MTA radio buttons in step with that registry value.
''' </summary>
Public Class dlgDiagnoseOptions

    ''' <summary>
    ''' Both cache folder paths are resolved once, when the dialog is created, and shared by every
    ''' cache-deletion branch of the OK handler.
    ''' </summary>
    Dim m_manpagesfolder = FolderFactory.GetFolder(FolderFactory.FolderType.Manpages)
    Dim m_cachefolder = FolderFactory.GetFolder(FolderFactory.FolderType.CodeCompletion)

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Every settings file below is built from this folder, and each delete is guarded by an
        ' Exists check, so a file that is already gone is simply skipped rather than raising an
        ' error.
        Dim setfolder As String = FolderFactory.GetFolder(FolderFactory.FolderType.Settings)

        If Me.CheckBoxRestoreAllSettings.Checked Then
            Dim rtn As DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show(Me, "You will lose all personal settings you defined." & vbCrLf & "Are you sure?", "Delete personal settings", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Answering No leaves the handler at once. No file is deleted, no flag is set, and the
            ' dialog stays open with no DialogResult assigned.
            If rtn = Windows.Forms.DialogResult.Yes Then
                'delete all personal settings files
                'delete codeholding file
                Dim codefile As String = IO.Path.Combine(setfolder, "editorsetting.bin")
                If IO.File.Exists(codefile) Then
                    IO.File.Delete(codefile)
                End If
                'delete layout file
                Dim layoutfile As String = IO.Path.Combine(setfolder, "layout.xml")
                If IO.File.Exists(layoutfile) Then
                    IO.File.Delete(layoutfile)
                End If
                'history file
                Dim histfile As String = IO.Path.Combine(setfolder, "history.csv")
                If IO.File.Exists(histfile) Then
                    IO.File.Delete(histfile)
                End If
                'recent file list
                Dim recentfile As String = IO.Path.Combine(setfolder, "recents.xml")
                If IO.File.Exists(recentfile) Then
                    IO.File.Delete(recentfile)
                End If
                'last opend file
                Dim lastopenedfile As String = IO.Path.Combine(setfolder, "lastopened.xml")
                If IO.File.Exists(lastopenedfile) Then
                    IO.File.Delete(lastopenedfile)
                End If
                'alias file
                Dim aliasfile As String = IO.Path.Combine(setfolder, "alias.csv")
                If IO.File.Exists(aliasfile) Then
                    IO.File.Delete(aliasfile)
                End If
                'black/white list
                Dim whitelistfile As String = IO.Path.Combine(setfolder, "whitelist.txt")
                If IO.File.Exists(whitelistfile) Then
                    IO.File.Delete(whitelistfile)
                End If
                Dim blacklistfile As String = IO.Path.Combine(setfolder, "blacklist.txt")
                If IO.File.Exists(blacklistfile) Then
                    IO.File.Delete(blacklistfile)
                End If
                ' The default user settings file is deleted, and then LoadUserSettings is called
                ' with that same path, so settings are reloaded after the file is gone. This step
                ' runs only when the file existed.
                Dim userfile As String = IO.Path.Combine(setfolder, "usersetting_Default.xml")
                If IO.File.Exists(userfile) Then
                    'delete file
                    IO.File.Delete(userfile)
                    Call UserSettingValues.LoadUserSettings("Default", userfile)
                End If
            Else
                Exit Sub
            End If
        Else
            'selected specific settings
            'codehold file
            If Me.CheckBoxEditorPersist.Checked Then
                ' In selective mode each check box maps to the same file as the restore-all
                ' branch. The usersetting_Default.xml file is deleted only by restore-all.
                Dim codefile As String = IO.Path.Combine(setfolder, "editorsetting.bin")
                If IO.File.Exists(codefile) Then
                    IO.File.Delete(codefile)
                End If
            End If
            'layout file
            If Me.CheckBoxDockingDefault.Checked Then
                Dim layoutfile As String = IO.Path.Combine(setfolder, "layout.xml")
                If IO.File.Exists(layoutfile) Then
                    IO.File.Delete(layoutfile)
                End If
            End If
            If Me.CheckBoxHistory.Checked Then
                Dim histfile As String = IO.Path.Combine(setfolder, "history.csv")
                If IO.File.Exists(histfile) Then
                    IO.File.Delete(histfile)
                End If
            End If
            If Me.CheckBoxRecent.Checked Then
                'recent file list
                Dim recentfile As String = IO.Path.Combine(setfolder, "recents.xml")
                If IO.File.Exists(recentfile) Then
                    IO.File.Delete(recentfile)
                End If
            End If
            'delete alias file
            If Me.CheckBoxAlias.Checked Then
                Dim aliasfile As String = IO.Path.Combine(setfolder, "alias.csv")
                If IO.File.Exists(aliasfile) Then
                    IO.File.Delete(aliasfile)
                End If
            End If
            'delete black/white list
            If Me.CheckBoxBW.Checked Then
                Dim whitelistfile As String = IO.Path.Combine(setfolder, "whitelist.txt")
                If IO.File.Exists(whitelistfile) Then
                    IO.File.Delete(whitelistfile)
                End If
                ' The whitelist variable is reused for the blacklist path, so the single
                ' CheckBoxBW removes both lists together.
                whitelistfile = IO.Path.Combine(setfolder, "blacklist.txt")
                If IO.File.Exists(whitelistfile) Then
                    IO.File.Delete(whitelistfile)
                End If
            End If
        End If
        ' When delete-all-cache is ticked, the individual cache check boxes in the Else branch are
        ' ignored entirely.
        If Me.CheckBoxDeleteCacheAll.Checked Then
            ' The rebuild flag is set before any deletion, so it ends up True even when neither
            ' folder exists.
            _ManageCacheBuild = True
            ' deletes cache folder
            If IO.Directory.Exists(m_cachefolder) Then
                ' A recursive delete followed by a create leaves the folder present but empty. A
                ' folder that was missing is not created. An IO exception here is not caught, so
                ' it leaves the handler before the flag and registry steps run.
                IO.Directory.Delete(m_cachefolder, True)
                IO.Directory.CreateDirectory(m_cachefolder)
            End If
            ' deletes cache manpages folder
            If IO.Directory.Exists(m_manpagesfolder) Then
                IO.Directory.Delete(m_manpagesfolder, True)
                IO.Directory.CreateDirectory(m_manpagesfolder)
            End If
        Else
            ' Each individual cache box deletes one file from the code-completion folder. Any
            ' ticked box sets the rebuild flag even when its file is absent.
            If Me.CheckBoxWMI.Checked Then
                _ManageCacheBuild = True
                ' deletes cache WMI files
                Dim cachefile As String = IO.Path.Combine(m_cachefolder, "wmi.bin")
                If IO.File.Exists(cachefile) Then
                    IO.File.Delete(cachefile)
                End If
            End If
            If Me.CheckBoxCOM.Checked Then
                _ManageCacheBuild = True
                ' deletes cache COM files
                Dim cachefile As String = IO.Path.Combine(m_cachefolder, "pids.bin")
                If IO.File.Exists(cachefile) Then
                    IO.File.Delete(cachefile)
                End If
            End If
            If Me.CheckBoxCmdlet.Checked Then
                _ManageCacheBuild = True
                ' deletes cache Cmdlet files
                Dim cachefile As String = IO.Path.Combine(m_cachefolder, "codecompletion.bin")
                If IO.File.Exists(cachefile) Then
                    IO.File.Delete(cachefile)
                End If
            End If
            ' Same wipe-and-recreate as the delete-all branch, but limited to the manual-page
            ' folder.
            If Me.CheckBoxDeleteCachedHelp.Checked Then
                _ManageCacheBuild = True
                ' deletes cache manpages folder
                If IO.Directory.Exists(m_manpagesfolder) Then
                    IO.Directory.Delete(m_manpagesfolder, True)
                    IO.Directory.CreateDirectory(m_manpagesfolder)
                End If
            End If
        End If
        ' This handler only ever sets these two flags to True. Leaving a box unticked keeps
        ' whatever value the flag already had.
        If Me.CheckBoxProfile.Checked Then
            _noProfile = True
        End If
        If Me.CheckBoxLog.Checked Then
            _diagnoselog = True
        End If
        ' set MTA or STA
        Try
            ' A ticked CheckBoxMTM stores an explicit default: STAdefault becomes 1 for STA and 0
            ' for MTA. CreateSubKey opens the key, creating it first if it is missing.
            If Me.CheckBoxMTM.Checked = True Then
                If Me.RadioButtonSTA.Checked Then
                    Dim regKey As Microsoft.Win32.RegistryKey
                    regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Melretro\PowerShellPlus")
                    regKey.SetValue("STAdefault", 1)
                    regKey.Close()
                Else
                    Dim regKey As Microsoft.Win32.RegistryKey
                    regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Melretro\PowerShellPlus")
                    regKey.SetValue("STAdefault", 0)
                    regKey.Close()
                End If
            Else
                ' An unticked CheckBoxMTM removes the explicit default by deleting the value. It
                ' then prunes the application's key, and the key above it, if they are left empty.
                Dim registryKey As Microsoft.Win32.RegistryKey
                registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melretro\PowerShellPlus", True)
                Dim NeedtoDeleteKeys As Boolean = False
                If registryKey IsNot Nothing Then
                    Try
                        ' DeleteValue throws when the value is absent. That case is logged, and
                        ' the emptiness check and pruning still run.
                        registryKey.DeleteValue("STAdefault")
                    Catch ex As Exception
                        Call CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                    ' The emptiness test runs on the still-open key after the delete. For example,
                    ' a key that held only STAdefault now has 0 values and 0 subkeys, so it is
                    ' marked for removal.
                    If registryKey.ValueCount = 0 AndAlso registryKey.SubKeyCount = 0 Then
                        NeedtoDeleteKeys = True
                    End If
                    Try
                        registryKey.Close()
                        If NeedtoDeleteKeys Then
                            ' The parent key is reopened writable so the child can be removed. The
                            ' parent is then checked the same way, and the key under Software is
                            ' deleted only when nothing else remains in it.
                            registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melretro", True)
                            registryKey.DeleteSubKey("PowerShellPlus")
                            NeedtoDeleteKeys = If(registryKey.ValueCount = 0 AndAlso registryKey.SubKeyCount = 0, True, False)
                            registryKey.Close()
                            If NeedtoDeleteKeys Then
                                registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
                                registryKey.DeleteSubKey("Melretro")
                                registryKey.Close()
                            End If
                        End If
                    Catch ex As Exception
                        Call CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Any registry failure is logged and swallowed, so the dialog still closes with OK.
            Call CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' OK is reached only after any chosen deletions and flags were applied, so the caller can
        ' treat it as "changes applied".
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel sets no flags and touches no files or registry values.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DiagnoseOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim regKey As Microsoft.Win32.RegistryKey
        ' Whether the application's key exists, not the value inside it, decides if the override
        ' box starts ticked.
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melretro\PowerShellPlus", False)
        If regKey IsNot Nothing Then
            Me.RadioButtonSTA.Enabled = True
            Me.RadioButtonMTA.Enabled = True
            Me.CheckBoxMTM.Checked = True
            Dim myval As Integer = -1
            Try
                ' A missing value makes GetValue return Nothing, and CInt turns that into 0. A
                ' non-numeric value throws, is logged, and leaves -1. In every case anything other
                ' than 1 selects MTA.
                myval = CInt(regKey.GetValue("STAdefault"))
            Catch ex As Exception
                Call CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
            If myval = 1 Then
                Me.RadioButtonSTA.Checked = True
            Else
                Me.RadioButtonMTA.Checked = True
            End If
            regKey.Close()
        Else
            Me.RadioButtonSTA.Enabled = False
            Me.RadioButtonMTA.Enabled = False
            Me.CheckBoxMTM.Checked = False
            ' With no key, the radio buttons are disabled and show the version-based default: STA
            ' when PSVersion.Major is 3, MTA otherwise.
            If PSVersion.Major = 3 Then
                Me.RadioButtonSTA.Checked = True
            Else
                Me.RadioButtonMTA.Checked = True
            End If

        End If
    End Sub

    Private Sub CheckBoxMTM_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMTM.CheckedChanged
        ' Ticking only enables the buttons and keeps the current selection. Unticking disables
        ' them and restores the same version-based default used at load, so OK then removes the
        ' stored value.
        If Me.CheckBoxMTM.Checked Then
            Me.RadioButtonSTA.Enabled = True
            Me.RadioButtonMTA.Enabled = True
        Else
            Me.RadioButtonSTA.Enabled = False
            Me.RadioButtonMTA.Enabled = False
            If PSVersion.Major = 3 Then
                Me.RadioButtonSTA.Checked = True
            Else
                Me.RadioButtonMTA.Checked = True
            End If
        End If
    End Sub
End Class
