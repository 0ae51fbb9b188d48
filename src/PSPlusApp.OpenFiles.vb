' Opens files and creates new documents as editor tabs in the main ribbon form, and saves the
' active document under a new path. OpenFile routes its input four ways: raw text, an empty path
' sent to the file dialog, a star-prefixed extension sent to CreateDoc, or a real path. A real
' path is either reselected if already open or loaded into an editor control chosen by its
' extension. For files on disk each branch builds a control, loads the text with a detected
' encoding, tags it with the extension, hands it to CreateNewTab and only then sets the Modified
' flag. OpenFileWithDialog feeds each chosen file back through OpenFile, GetEditorForPath finds an
' open PowerShell editor by file name, and SaveAs writes the active editor, retitles its tab and
' records the path in the recent list.
Imports System.IO
Imports System.Text
Imports TracerX
Imports ActiproSoftware
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.IntelliPrompt
Imports Microsoft.PowerShell.Commands.Utility
Imports System.Management.Automation
Imports System.Management.Automation.Language
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Net.Mime
Imports DevComponents.DotNetBar.SyntaxEditor
Imports DevComponents
Imports DevComponents.DotNetBar
Imports PSP.Utility.PSPHelper
Imports PSP.Components
Imports System.Text.RegularExpressions.Regex

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region " Opening Files "
    ''' <summary>
    ''' Opens content in a new editor tab; path means different things depending on ascontent and
    ''' its first character. Only the empty-path branch returns a computed value; every other branch
    ''' ends with Exit Function or falls through, so the caller gets the Boolean default False.
    ''' Errors from any branch are written to CLog instead of being raised.
    ''' </summary>
    Function OpenFile(ByVal path As String, ByVal ascontent As Boolean, ByVal title As String, Optional ByVal reloaded As Boolean = False) As Boolean


        Try
            Dim addr As Integer
            ' In content mode path holds the script text itself, not a file name, so it is placed
            ' straight into a PowerShell editor with no filename, tagged as ".ps1" and flagged
            ' modified and dirty.
            If ascontent Then
                ' Create new tabbed MDI child window.
                Dim ctrl As New PSEditorControl(Me, False)
                ctrl.SyntaxEditorMain.Document.Filename = ""
                ctrl.SyntaxEditorMain.Document.Text = path
                ctrl.Tag = ".ps1"
                CreateNewTab(title, path, ctrl, False)
                ctrl.SyntaxEditorMain.Document.Modified = True
                ctrl._isDirty = True
                Exit Function
            End If

            ' An empty path means no target was given, so the user picks files and the dialog
            ' result becomes the return value.
            If path = "" Then
                Return OpenFileWithDialog()
            End If

            ' A leading asterisk asks for a new empty document of that type, e.g. "*.ps1" calls
            ' CreateDoc(".ps1", title, title); title is used as both caption and tooltip.
            If path.StartsWith("*") Then
                CreateDoc(path.Substring(1), title, title)
                Exit Function
            End If

            ' Trimming comes before the open check so a path with stray spaces still matches an
            ' already open tab. CheckIfFileOpen gives -1 when no tab holds the file, otherwise a
            ' tab index used below.
            path = path.Trim
            addr = CheckIfFileOpen(path)

            ' open/select it.
            If addr = -1 Then
                If File.Exists(path) Then
                    ' A reload that supplies a non-empty title keeps that title; any other call
                    ' shows just the file name, e.g. "C:\scripts\a.ps1" gives "a.ps1".
                    If reloaded And (title = "") = False Then

                    Else
                        title = System.IO.Path.GetFileName(path)
                    End If


                    ' The extension is lowercased, so "Run.PS1" picks the PowerShell case; an
                    ' extension with no case of its own falls to the generic text editor.
                    Select Case System.IO.Path.GetExtension(path).ToLower

                        Case ".ps1", ".psm1", ".psd1"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New PSEditorControl(Me, False)
                            ' The And masks out every attribute except ReadOnly, so a file that is
                            ' read-only and hidden still compares equal to ReadOnly and opens the
                            ' editor in read-only mode.
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            ' The detected encoding is used both to load the text and to set the
                            ' control's Encoding, which SaveAs later writes back with.
                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode

                            ' CreateNewTab gets the reloaded flag, and the Modified flag is only
                            ' set once the tab exists.
                            CreateNewTab(title, path, ctrl, reloaded)

                            ' A reloaded document is shown as changed and its filename is cleared,
                            ' so it is no longer bound to path; only a normal open records the
                            ' file in the recent list.
                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                                ' Per-document settings are restored only for PowerShell editors,
                                ' matching SaveDocuemntSetting in SaveAs, which also runs only for
                                ' that control type.
                                ctrl.LoadDocumentSetting()
                            End If

                        Case ".bat", ".cmd"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New BATEditorControl(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        Case ".vbs"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New VBSEditorControl(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        ' Snippet files are parsed as XML rather than loaded as plain text, so
                        ' this branch has its own Try: a malformed snippet is logged here and no
                        ' tab is created.
                        Case ".snippet"
                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditorSnippets(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            Try
                                Dim encode As Encoding = GlobalData.DetectEncoding(path)
                                ' The raw text is read separately with the detected encoding and
                                ' passed to setupSnippet as the display text alongside the parsed
                                ' snippet.
                                Dim str As StreamReader = FileIO.FileSystem.OpenTextFileReader(path, encode)
                                Dim displaytext As String = str.ReadToEnd
                                str.Close()
                                ctrl.SyntaxEditorMain.Document.Filename = path
                                ' Only the first snippet in the file is used; a file with no
                                ' snippets makes the index fail and lands in the inner Catch.
                                ctrl.setupSnippet(CodeSnippet.LoadFromXml(path, False)(0), displaytext)
                                ctrl.Encoding = encode

                                CreateNewTab(title, path, ctrl, reloaded)

                                If reloaded = True Then
                                    ctrl.SyntaxEditorMain.Document.Modified = True
                                    ctrl.SyntaxEditorMain.Document.Filename = ""
                                Else
                                    Me.AddToRecent(path)
                                    ctrl.SyntaxEditorMain.Document.Modified = False
                                End If

                            Catch ex As Exception
                                ' Logging here keeps a bad snippet from reaching the outer
                                ' handler.
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                        ' Both PowerShell XML formats and plain XML share the XML editor.
                        Case ".xml", ".ps1xml", ".psc1"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditXML(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        Case ".htm", ".html"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditHTM(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        ' C# and VB files share one editor class; the EditorMode argument selects
                        ' the language.
                        Case ".cs"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditDotNet(Me, EditDotNet.EditorMode.csharp)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode

                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        Case ".vb"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditDotNet(Me, EditDotNet.EditorMode.vbnet)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, GlobalData.DetectEncoding(path))
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        Case ".sql"

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditorSQL(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, GlobalData.DetectEncoding(path))
                            ctrl.Tag = System.IO.Path.GetExtension(path).ToLower
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                        ' Any other extension is opened as plain text and tagged ".txt" whatever
                        ' its real extension, so "notes.log" is tagged ".txt".
                        Case Else

                            ' Create new tabbed MDI child window.
                            Dim ctrl As New EditorGenericText(Me)
                            If (System.IO.File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ctrl._readonly = True
                            Else
                                ctrl._readonly = False
                            End If

                            Dim encode As Encoding = GlobalData.DetectEncoding(path)
                            ctrl.SyntaxEditorMain.Document.LoadFile(path, encode)
                            ctrl.Tag = ".txt"
                            ctrl.Encoding = encode


                            CreateNewTab(title, path, ctrl, reloaded)

                            If reloaded = True Then
                                ctrl.SyntaxEditorMain.Document.Modified = True
                                ctrl.SyntaxEditorMain.Document.Filename = ""
                            Else
                                Me.AddToRecent(path)
                                ctrl.SyntaxEditorMain.Document.Modified = False
                            End If

                    End Select


                Else
                    ' Reached only when the path is not open in a tab and does not exist on disk.
                    meMessageBox("File """ + path + """ not found.", "Open File", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                 MessageBoxDefaultButton.Button1, False)
                End If

            Else
                ' The file is already open, so its existing tab is selected instead of a second
                ' copy being loaded.
                BarMainApp.SelectedDockTab = addr
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Function
    ''' <summary>
    ''' Creates a new untitled document of the given type, optionally prefilled from a template. The
    ''' tooltip doubles as a flag: the text "unsaved document" in any letter case makes savedoc
    ''' True, and that is passed only to the PowerShell editor constructors.
    ''' </summary>
    Friend Sub CreateDoc(ByVal extension As String, ByVal Title As String, ByVal tooltip As String)
        Dim savedoc As Boolean = False
        If tooltip.ToLower = "unsaved document" Then
            savedoc = True
        End If
        Try
            ' spath starts as the template folder and is extended with a default file name inside
            ' the branch that needs it; each call takes just one branch, so it is combined only
            ' once.
            Dim spath As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Templates)
            ' With templates switched off every new document starts empty.
            Dim useTemplate As Boolean = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTemplates)

            Select Case extension.ToLower
                Case ".ps1"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New PSEditorControl(Me, savedoc)
                    ctl.Tag = extension.ToLower
                    ' A missing default template is skipped silently and the editor stays empty.
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.ps1")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If
                    ' Clearing the filename keeps the new document unbound to the template file it
                    ' was filled from.
                    ctl.SyntaxEditorMain.Document.Filename = ""

                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".psm1"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New PSEditorControl(Me, savedoc)
                    ctl.Tag = extension.ToLower
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.psm1")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".psd1"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New PSEditorControl(Me, savedoc)
                    ctl.Tag = extension.ToLower
                    If useTemplate = True Then
                        ' Module manifests use a snippet from the snippets folder instead of a
                        ' template file, and it is activated in the editor rather than loaded as
                        ' text.
                        Dim manifestPath As String
                        manifestPath = IO.Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Snippets) & "\EditorSnippets\Modules", "module manifest.snippet")
                        Dim psnippets As CodeSnippet() = CodeSnippet.LoadFromXml(manifestPath, False)
                        ' Only the first snippet in the manifest file is activated.
                        ctl.SyntaxEditorMain.IntelliPrompt.CodeSnippets.Activate(psnippets(0))

                    End If
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".bat", ".cmd"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New BATEditorControl(Me)
                    ctl.Tag = extension.ToLower
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".vbs"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New VBSEditorControl(Me)
                    ctl.Tag = extension.ToLower
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    ' The VBScript and SQL branches use the untitled resource text as tooltip
                    ' instead of the tooltip argument.
                    CreateNewTab(Title, My.Resources.Messages.Untitledtxt, ctl, False)

                Case ".sql"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditorSQL(Me)
                    ctl.Tag = extension.ToLower
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, My.Resources.Messages.Untitledtxt, ctl, False)

                Case ".htm", ".html"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditHTM(Me)
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.htm")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If

                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".xml"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditXML(Me)

                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.xml")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If

                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".vb"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditDotNet(Me, EditDotNet.EditorMode.vbnet)
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.vb")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If

                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".cs"

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditDotNet(Me, EditDotNet.EditorMode.csharp)
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.cs")
                        If File.Exists(spath) Then
                            ctl.SyntaxEditorMain.Document.LoadFile(spath, GlobalData.DetectEncoding(spath))
                        End If
                    End If
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                Case ".snippet"
                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditorSnippets(Me)
                    ' Unlike the other templates, the snippet template is not checked with
                    ' File.Exists; a missing or malformed file throws and is logged by the Catch
                    ' below, and no tab is created.
                    If useTemplate = True Then
                        spath = IO.Path.Combine(spath, "default.snippet")

                        Dim str As StreamReader = FileIO.FileSystem.OpenTextFileReader(spath, GlobalData.DetectEncoding(spath))
                        Dim displaytext As String = str.ReadToEnd
                        str.Close()
                        ctl.setupSnippet(CodeSnippet.LoadFromXml(spath, False)(0), displaytext)
                    End If
                    ctl.Tag = extension.ToLower
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)

                ' Unknown extensions get a generic text editor tagged with the given extension.
                Case Else

                    ' Create new tabbed MDI child window.
                    Dim ctl As New EditorGenericText(Me)
                    ctl.Tag = extension.ToLower
                    ctl.SyntaxEditorMain.Document.Filename = ""
                    CreateNewTab(Title, tooltip, ctl, False)
            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region " File Handling "
    ''' <summary>
    ''' Open the openfile dialog and add as many files opened to the editor control.
    ''' </summary>
    Function OpenFileWithDialog() As Boolean
        Try
            With OpenFileDialog1
                .AddExtension = True
                .CheckFileExists = True
                .CheckPathExists = True
                .DefaultExt = ".ps1"
                .DereferenceLinks = True

                ' The filter text comes from the shared host object, so the dialog lists the same
                ' file types as the rest of the application.
                .Filter = PSP.Components.PlusHost.main._filtertext
                ' Several files can be picked at once; each opens in its own tab.
                .Multiselect = True
                .RestoreDirectory = True
                .ShowHelp = False
                .ShowReadOnly = False
                .Title = "Open File"
                .ValidateNames = True
                .FileName = ""

                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

                Dim res As DialogResult = .ShowDialog(Me)
                resetBreakHandler()
                ' Any result other than Cancel is treated as acceptance.
                If res <> Windows.Forms.DialogResult.Cancel Then
                    ' Each selected name goes back through OpenFile, so files that are already
                    ' open are reselected rather than duplicated.
                    For Each str As String In .FileNames
                        If str <> "" Then
                            OpenFile(str)
                        End If
                    Next

                    ' True means the dialog was accepted, not that every file opened.
                    Return True
                Else
                    Return False
                End If

            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

#Region " Methods "

    ''' <summary>
    ''' Finds an open PowerShell editor tab for path, selects it and returns its control, or returns
    ''' Nothing when none matches or an error is logged. Matching ignores letter case and tries the
    ''' document filename first, then the editor's _mytempname, so untitled documents can be found
    ''' too.
    ''' </summary>
    Function GetEditorForPath(ByVal path As String) As PSEditorControl
        Try

            ' cnt counts every dock item, including ones that are not PowerShell editors, so it
            ' stays equal to the tab's position for SelectBarTab.
            Dim cnt As Integer = 0
            For Each itm As DevComponents.DotNetBar.DockContainerItem In Me.BarMainApp.Items
                Dim panel As System.Windows.Forms.Panel = itm.Control
                ' Only the first child of each tab panel is examined; an empty panel or a
                ' different editor type gives Nothing and is skipped.
                Dim ctrl As PSEditorControl = If(panel.Controls.Count > 0, TryCast(panel.Controls(0), PSEditorControl), Nothing)

                If Not ctrl Is Nothing Then
                    If Not ctrl.SyntaxEditorMain.Document.Filename Is Nothing Then
                        ' Both sides are lowercased, so "C:\A.PS1" matches "c:\a.ps1".
                        If ctrl.SyntaxEditorMain.Document.Filename.ToLower = path.ToLower Then
                            Me.SelectBarTab(cnt)
                            Return ctrl
                        End If
                    End If

                    ' Checked even when the filename did not match, so a document without a saved
                    ' path can still be found by this name.
                    If ctrl._mytempname.ToLower = path.ToLower Then
                        Me.SelectBarTab(cnt)
                        Return ctrl
                    End If
                End If
                ' Incremented for every item, matched or not, to keep the index aligned with
                ' Items.
                cnt += 1
            Next

            Return Nothing
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the active document to path and rebinds the active tab to it. The save format depends
    ''' on the extension: XML and console files are always UTF-8, PowerShell scripts may be signed
    ''' afterwards, snippets are saved through the snippet editor, and everything else keeps the
    ''' editor's encoding. All branches use CRLF line endings.
    ''' </summary>
    Sub SaveAs(ByVal path As String)
        ' XML and PowerShell console files are always written as UTF-8, ignoring the encoding they
        ' were opened with.
        If path.ToLower.EndsWith(".xml") OrElse path.ToLower.EndsWith(".psc1") Then
            _activeEdit.Document.SaveFile(path, System.Text.Encoding.UTF8, LineTerminator.CarriageReturnNewline)
        ElseIf (path.ToLower.EndsWith(".ps1") Or path.ToLower.EndsWith(".psm1")) _
           AndAlso UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.CertOnSave) _
           AndAlso GlobalVars.certSignature <> "" Then

            ' Signing applies only when the setting is on and a certificate value is stored; the
            ' file is saved first because the signing command works on the file on disk.
            _activeEdit.Document.SaveFile(path, _ActiveEditor.Encoding, LineTerminator.CarriageReturnNewline)
            ' The certificate is looked up by name under the current user's personal store. Single
            ' quotes in the path are doubled for the PowerShell single-quoted string, e.g.
            ' it's.ps1 becomes it''s.ps1.
            Dim scmd As String = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" _
            & GlobalVars.certSignature & ") -filepath '" & path.Replace("'", "''") & "'"
            ExecuteSilent(scmd)

            ' The file is reloaded so the editor shows the content as it is on disk after the
            ' signing command ran.
            _activeEdit.Document.LoadFile(path, GlobalData.DetectEncoding(path))
        Else
            ' A snippet save goes through the snippet editor's own SaveSnippet; the conversion
            ' below requires the active editor to be an EditorSnippets control.
            If path.ToLower.EndsWith(".snippet") Then
                Dim es As EditorSnippets = _ActiveEditor
                es.SaveSnippet(path)
            Else
                _activeEdit.Document.SaveFile(path, _ActiveEditor.Encoding, LineTerminator.CarriageReturnNewline)
            End If

        End If

        ' These three fields are reset after every save, whichever branch wrote the file.
        _ActiveEditor.nodeFullPath = ""
        _ActiveEditor.nodeIndex = -1
        _ActiveEditor.QCPath = ""
        ' Binding the document to the new path lets GetEditorForPath and later saves find it under
        ' that name.
        _activeEdit.Document.Filename = path

        ' Only PowerShell editors keep per-document settings, the same ones OpenFile restores
        ' through LoadDocumentSetting.
        If TypeOf _ActiveEditor Is PSEditorControl Then
            DirectCast(_ActiveEditor, PSEditorControl).SaveDocuemntSetting()
        End If

        ' Cleared last so that nothing done after the write marks the document as changed again.
        _activeEdit.Document.Modified = False

        Dim title As String = System.IO.Path.GetFileName(path)
        ' Names longer than 40 characters are shortened to the first 32, "...", and the last 8,
        ' e.g. a 50-character name keeps characters 0 to 31 and 42 to 49, giving 43 characters.
        If title.Length > 40 Then
            title = title.Substring(0, 32) & "..." & title.Substring(title.Length - 8, 8)
        End If

        _activeBar.SelectedDockContainerItem.Text = title
        ' VB strings have no escapes, so this doubles the backslash in each literal backslash-n
        ' pair, e.g. "C:\new\a.ps1" shows in the tooltip as "C:\\new\a.ps1".
        _activeBar.SelectedDockContainerItem.Tooltip = path.Replace("\n", "\\n")
        AddToRecent(path)
    End Sub


#End Region

End Class
