' Hosts a code editor inside a WinForms user control that serves as the base class for editor
' tabs. The constructor reads user settings into private backing fields through
' SyntaxEditorSettingInit. Load then configures editor behaviour and pushes those fields into the
' editor through SyntaxEditorSettingApply, so a change made through an Editor* or Document*
' property shows only after another apply call. Gaining focus registers the instance as the
' parent's active editor and swaps menus. Text changes update the dirty flags, clear error
' squiggles and track snippet insertion so the caret can be moved afterwards. Span-indicator
' layers named "syntaxerror", "Current statement" and "Breakpoint" mark errors, the debugger's
' current statement and breakpoints, and breakpoints are set and removed by running PowerShell
' breakpoint cmdlets through the parent.
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Products.SyntaxEditor
Imports ActiproSoftware.Products.Shared
Imports ActiproSoftware.WinUICore
Imports System.Threading
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Management.Automation
Imports PSP.Components.Editor.EditorBaseControl

Partial Public Class UserControlEditorBase
    Inherits System.Windows.Forms.UserControl

    Public Event eiSetBreakHandler()
    Public Event eCheckoutFile(ByVal sender As Object, ByVal path As String)
    ''' <summary>
    ''' Owning application window. It supplies the active-editor fields, the source-control panel,
    ''' save/open and ExecuteUI. It must be assigned before the control gains focus or a read-only
    ''' document is edited, because those paths dereference it with no null check.
    ''' </summary>
    Friend WithEvents _parent As PSPlusApp
    Friend _merged As Boolean = False
    ''' <summary>
    ''' Backing store for Discarded.
    ''' </summary>
    Friend _isDiscarded As Boolean
    Friend _tempname As String = ""
    ''' <summary>
    ''' Stays -1 until a caller assigns nodeIndex.
    ''' </summary>
    Friend _nodeIndex As Integer = -1
    Friend _QCPath As String = ""
    Friend _nodeFullPath As String = ""
    Friend _Type As String = ""
    ''' <summary>
    ''' Errors drawn by AddErrorIndicatorLine. Each item's _line is 1-based, because the code
    ''' indexes Lines with _line - 1. A positive _Column marks a single character, and any other
    ''' value marks the whole line.
    ''' </summary>
    Friend _ErrorList As New Collection(Of ErrorItem)
    ''' <summary>
    ''' Stays Nothing until AddErrorLayer runs. AddSquiggleLine dereferences it, so squiggles added
    ''' before AddErrorLayer fail with a logged exception and are not drawn.
    ''' </summary>
    Friend ErrorLayer As SpanIndicatorLayer = Nothing
    ''' <summary>
    ''' Shared by every editor instance, so only one find/replace window exists. EnterControl and
    ''' FindReplace retarget it to whichever editor is active.
    ''' </summary>
    Friend Shared findReplaceForm As FindReplaceForm2
    ''' <summary>
    ''' CodeKind of the snippet being activated. TimerSnippetInserted_Tick reads a positive value as
    ''' a line offset inside the snippet and then resets it to 0.
    ''' </summary>
    Friend _codekind As Integer = 0
    ''' <summary>
    ''' Zero-based line where the last snippet was inserted. -1 means no snippet is pending, and
    ''' CodeSnippetDeactivated restores -1 once it has used the value.
    ''' </summary>
    Friend _snippetstartline As Integer = -1
    ''' <summary>
    ''' Cleared whenever non-whitespace text is inserted.
    ''' </summary>
    Friend _lasterrmsg As String = ""
    ''' <summary>
    ''' Set on every document modification, programmatic ones included. Nothing in this class resets
    ''' it.
    ''' </summary>
    Friend _ScriptHasChanged As Boolean = False
    ''' <summary>
    ''' Latches to True the first time the document reports Modified after a change. It is not
    ''' cleared here.
    ''' </summary>
    Friend _isDirty As Boolean = False
    Friend _currentIndicator As SpanIndicator = Nothing
    ''' <summary>
    ''' Cleared each time the current-statement highlight is drawn.
    ''' </summary>
    Friend _doShowBusy As Boolean
    ''' <summary>
    ''' Set to True the first time the debugger's current statement is highlighted in this editor.
    ''' </summary>
    Friend _istouched As Boolean = False
    ''' <summary>
    ''' When True, GetIcon returns the locked icon and any user edit triggers the source-control
    ''' checkout path in DocumentPreTextChanging.
    ''' </summary>
    Friend _readonly As Boolean = False
    ''' <summary>
    ''' Starts as the system default encoding. SyntaxEditorSettingInit replaces it from the Encoding
    ''' user setting.
    ''' </summary>
    Friend _encoding As System.Text.Encoding = System.Text.Encoding.Default
    ''' <summary>
    ''' Compared across open editors in ToggleBreakpoint(line) to find this editor's tab when the
    ''' document has no file name yet.
    ''' </summary>
    Friend _mytempname As String = ""
    ''' <summary>
    ''' Raised when an edit inserts or deletes whole lines.
    ''' </summary>
    Friend _updateBreakpoint As Boolean = False

    ''' <summary>
    ''' SyntaxEditorSettingInit is Overridable and called from the constructor. A derived override
    ''' therefore runs before the derived class's own field initializers and constructor body.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SyntaxEditorSettingInit()
    End Sub
    ''' <summary>
    ''' Order matters here: SyntaxEditorInit sets editor behaviour first, then
    ''' SyntaxEditorSettingApply copies the fields filled in by the constructor. PanelExitInput is
    ''' raised above the editor so it overlays it when a snippet field is shown.
    ''' </summary>
    Friend Sub UserControlEditorBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PanelExitInput.BringToFront()
        SyntaxEditorInit()
        SyntaxEditorSettingApply()
    End Sub

    ''' <summary>
    ''' One-time editor configuration done at Load. Any exception is logged and the remaining
    ''' settings in the block are skipped rather than rethrown.
    ''' </summary>
    Sub SyntaxEditorInit()
        Try
            ' The built-in menu is turned off because SyntaxEditorMain_MouseClick shows
            ' ContextMenuStripBase instead.
            Me.SyntaxEditorMain.DefaultContextMenuEnabled = False

            'enable the word wrap glyph
            Me.SyntaxEditorMain.WordWrapGlyphVisible = True
            'the Auto indent will indent the inserted line, not the snippet first line.
            Me.SyntaxEditorMain.IntelliPrompt.CodeSnippets.AutoIndentSnippetCode = True
            'enable drop shadow
            Me.SyntaxEditorMain.IntelliPrompt.DropShadowEnabled = True
            'enable code folding
            Me.SyntaxEditorMain.Document.Outlining.Mode = ActiproSoftware.SyntaxEditor.OutliningMode.Automatic

            'turn on code window current line high light
            Dim renderer As ActiproSoftware.SyntaxEditor.ISyntaxEditorRenderer = Me.SyntaxEditorMain.RendererResolved
            ' Back colour and border use the same colour, so the highlighted line shows no
            ' separate outline.
            renderer.CurrentLineHighlightBackColor = Color.LightYellow
            renderer.CurrentLineHighlightBorderColor = Color.LightYellow
            renderer = Nothing

            ' Keeps parameter-info popups from staying on screen when the user switches to another
            ' window.
            Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.HideOnParentFormDeactivate = True

        Catch ex As Exception

            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Runs whenever this control or a child gains focus.
    ''' </summary>
    Public Sub _Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        EnterControl()
    End Sub
    ''' <summary>
    ''' GlobalVars._isHiding acts as a re-entry guard. Hiding the previous editor's menu can move
    ''' focus, and any Enter that fires while the flag is set returns at once. The flag is cleared
    ''' again on both the success path and the error path.
    ''' </summary>
    Sub EnterControl()
        Try
            If GlobalVars._isHiding Then
                'Application is closing so we don't want to select another tab
                Return
            End If
            ' Re-entering the editor that is already active does nothing, so menus are not rebuilt
            ' on every focus change inside it.
            If _parent._ActiveEditor Is Me Then
                Return
            End If
            If _parent._ActiveEditor IsNot Nothing Then
                GlobalVars._isHiding = True
                _parent._ActiveEditor.HideMenu()
            End If
            ' Assigned before ShowMenu, so a derived ShowMenu already sees this editor as the
            ' active one.
            _parent._ActiveEditor = Me
            ShowMenu()
            ' The shared find form follows focus, so its searches act on the editor the user is
            ' in.
            If findReplaceForm IsNot Nothing Then
                findReplaceForm.SyntaxEditor = Me.SyntaxEditorMain
            End If
            _parent._activeEdit = Me.SyntaxEditorMain
            ' Assumes the control sits two levels below a bar. Any other host throws here, and the
            ' Catch logs it after the active editor has already switched.
            _parent._activeBar = CType(Me.Parent.Parent, DevComponents.DotNetBar.Bar)
            _parent._ActiveEditor = Me
            GlobalVars._isHiding = False

        Catch ex As Exception
            ' A failure must not leave _isHiding set, or no editor is ever entered again.
            GlobalVars._isHiding = False
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ' Scriptfile tracking by node when scripting to/from QC
    Public Property Discarded() As Boolean
        Get
            Return _isDiscarded
        End Get
        Set(ByVal value As Boolean)
            _isDiscarded = value
        End Set
    End Property
    Public Property nodeIndex() As Integer
        Get
            Return _nodeIndex
        End Get
        Set(ByVal value As Integer)
            _nodeIndex = value
        End Set
    End Property
    Public Property QCPath() As String
        Get
            Return _QCPath
        End Get
        Set(ByVal value As String)
            _QCPath = value
        End Set
    End Property
    Public Property nodeFullPath() As String
        Get
            Return _nodeFullPath
        End Get
        Set(ByVal value As String)
            _nodeFullPath = value
        End Set
    End Property
    ''' <summary>
    ''' Holds _tempname, which is separate from _mytempname, the name used by the breakpoint tab
    ''' lookup.
    ''' </summary>
    Public Property TempName() As String
        Get
            Return _tempname
        End Get
        Set(ByVal value As String)
            _tempname = value
        End Set
    End Property
    ''' <summary>
    ''' Returned unchanged by GetDocType.
    ''' </summary>
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property
    'Encoding
    Public Property Encoding() As System.Text.Encoding
        Get
            Return _encoding
        End Get
        Set(ByVal value As System.Text.Encoding)
            _encoding = value
        End Set
    End Property

    ' Syntax Editor Settings allow the user to change the Syntax Editor settings via the control properties.
    '   Then they are applied with a call to SyntaxEditorSettingApply.
    ' EditorFont is changed to determine the font of the editor.
    Public Property EditorFont() As Drawing.Font
        Get
            ' Nothing until SyntaxEditorSettingInit builds a font, because _Font has no
            ' initializer.
            Return _Font
        End Get
        Set(ByVal value As Drawing.Font)
            _Font = value
        End Set
    End Property
    Public Property EditorWordWrap() As ActiproSoftware.SyntaxEditor.WordWrapType
        Get
            Return _WordWrap
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.WordWrapType)
            _WordWrap = value
        End Set
    End Property
    Public Property EditorWhitespaceLineEndsVisible() As Boolean
        Get
            Return _WhitespaceLineEndsVisible
        End Get
        Set(ByVal value As Boolean)
            _WhitespaceLineEndsVisible = value
        End Set
    End Property
    Public Property EditorLineNumberMarginVisible() As Boolean
        Get
            Return _LineNumberMarginVisible
        End Get
        Set(ByVal value As Boolean)
            _LineNumberMarginVisible = value
        End Set
    End Property
    Public Property EditorWhitespaceSpacesVisible() As Boolean
        Get
            Return _WhitespaceSpacesVisible
        End Get
        Set(ByVal value As Boolean)
            _WhitespaceSpacesVisible = value
        End Set
    End Property
    Public Property EditorWhitespaceTabsVisible() As Boolean
        Get
            Return _WhitespaceTabsVisible
        End Get
        Set(ByVal value As Boolean)
            _WhitespaceTabsVisible = value
        End Set
    End Property
    ''' <summary>
    ''' SyntaxEditorSettingApply coerces a value of 0 to 1 when it runs.
    ''' </summary>
    Public Property DocumentTabSize() As Integer
        Get
            Return _Document_TabSize
        End Get
        Set(ByVal value As Integer)
            _Document_TabSize = value
        End Set
    End Property
    Public Property DocumentAutoCaseCorrectEnabled() As Boolean
        Get
            Return _Document_AutoCaseCorrectEnabled
        End Get
        Set(ByVal value As Boolean)
            _Document_AutoCaseCorrectEnabled = value
        End Set
    End Property
    Public Property DocumentAutoConvertTabsToSpaces() As Boolean
        Get
            Return _Document_AutoConvertTabsToSpaces
        End Get
        Set(ByVal value As Boolean)
            _Document_AutoConvertTabsToSpaces = value
        End Set
    End Property

    ''' <summary>
    ''' These initial values are what SyntaxEditorSettingApply uses for any setting that
    ''' SyntaxEditorSettingInit did not reach.
    ''' </summary>
    Private _Font As Drawing.Font
    Private _WordWrap As ActiproSoftware.SyntaxEditor.WordWrapType = WordWrapType.None
    Private _WhitespaceLineEndsVisible As Boolean = True
    Private _LineNumberMarginVisible As Boolean = True
    Private _WhitespaceSpacesVisible As Boolean = True
    Private _WhitespaceTabsVisible As Boolean = True
    Private _Document_TabSize As Integer = 4
    Private _Document_AutoCaseCorrectEnabled As Boolean = True
    Private _Document_AutoConvertTabsToSpaces As Boolean = True

    ''' <summary>
    ''' Copies every backing field into the editor and its document. The line-number margin gets the
    ''' same font as the text so the numbers line up with text rows.
    ''' </summary>
    Public Overridable Sub SyntaxEditorSettingApply()
        SyntaxEditorMain.Font = _Font
        SyntaxEditorMain.LineNumberMarginFont = _Font
        SyntaxEditorMain.WordWrap = _WordWrap
        SyntaxEditorMain.LineNumberMarginVisible = _LineNumberMarginVisible
        SyntaxEditorMain.WhitespaceSpacesVisible = _WhitespaceSpacesVisible
        SyntaxEditorMain.WhitespaceTabsVisible = _WhitespaceTabsVisible
        SyntaxEditorMain.WhitespaceLineEndsVisible = _WhitespaceLineEndsVisible
        If _Document_TabSize = 0 Then _Document_TabSize = 1 ' a tab size of 0 is not allowed
        ' The field itself was overwritten just above, so DocumentTabSize also reports 1
        ' afterwards.
        SyntaxEditorMain.Document.TabSize = _Document_TabSize
        SyntaxEditorMain.Document.AutoCaseCorrectEnabled = _Document_AutoCaseCorrectEnabled
        SyntaxEditorMain.Document.AutoConvertTabsToSpaces = _Document_AutoConvertTabsToSpaces
    End Sub
    ''' <summary>
    ''' Passed to Cmd_RunScript. StartScript chooses dotsourced or normal from the tempdotsource
    ''' user setting.
    ''' </summary>
    Public Enum run_options
        normal = 0
        dotsourced = 1
    End Enum
    ''' <summary>
    ''' Optional range for Cmd_RunScript, defaulting to all. The base Cmd_RunScript ignores it.
    ''' </summary>
    Enum run_range
        all = 0
        selection = 1
        toPosition = 2
        fromPosition = 3
    End Enum
    ''' <summary>
    ''' Chooses which tab FindReplace selects when the find form opens.
    ''' </summary>
    Public Enum FindReplaceStartup
        [Find]
        [Replace]
        [FindInFiles]
    End Enum
    ''' <summary>
    ''' Fills the backing fields from user settings, without touching the editor. All reads share
    ''' one Try, so an exception part-way through leaves every later field at its default and the
    ''' encoding at the system default.
    ''' </summary>
    Public Overridable Sub SyntaxEditorSettingInit()
        Try
            Const DefaultFontSize As Integer = 6
            Const MinFontSize As Integer = 6
            Const MaxFontSize As Integer = 30
            Dim fsize As Integer = DefaultFontSize
            Dim fstyle As Integer = 0
            ' The variable is passed by reference along with the bounds 6..30. Its starting value
            ' of 6 stays if nothing is assigned.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, fsize, MinFontSize, MaxFontSize)
            ' The style number is cast to FontStyle flags. For example, 3 becomes Bold Or Italic
            ' and 0 becomes Regular.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, fstyle, 0, 16)

            EditorFont = New Font(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace), fsize, CType(fstyle, System.Drawing.FontStyle))
            EditorLineNumberMarginVisible = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSLineNumbering)
            ' A boolean setting maps onto two wrap modes: Word when set, None otherwise.
            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSWordWrap) = True Then
                EditorWordWrap = WordWrapType.Word
            Else
                EditorWordWrap = WordWrapType.None
            End If

            EditorWhitespaceSpacesVisible = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitespace)
            EditorWhitespaceLineEndsVisible = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowLineEndings)

            ' AutoConvert Tabs now applied at syntax editor level, not document level.
            DocumentAutoConvertTabsToSpaces = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs)
            DocumentAutoCaseCorrectEnabled = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DontAutoCaseCorrect)
            ' DocumentTabSize is a property passed ByRef. VB copies its value in and writes it
            ' back through the setter after the call, with bounds 1..9.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorSpaces, DocumentTabSize, 1, 9)
            EditorWhitespaceTabsVisible = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitetabs)

            ' Only these four exact names are recognised. Any other string, including an unknown
            ' name, falls back to the system default encoding.
            Dim _sysencstring As String = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.Encoding)
            Select Case _sysencstring
                Case "Default"
                    Encoding = System.Text.Encoding.Default
                Case "Unicode"
                    Encoding = System.Text.Encoding.Unicode
                Case "Unicode (Big-Endian)"
                    Encoding = System.Text.Encoding.BigEndianUnicode
                Case "Unicode (UTF-8)"
                    Encoding = System.Text.Encoding.UTF8
                Case Else
                    Encoding = System.Text.Encoding.Default
            End Select

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

#Region "Commands"
    ''' <summary>
    ''' Used to comment a line or selection in code editor
    ''' </summary>
    Public Overridable Sub CommentLine()
        Try
            ' The delimiter comes from the document's current language, so the same command
            ' follows whatever language the document uses.
            SyntaxEditorMain.SelectedView.CommentLines(SyntaxEditorMain.Document.Language.LineCommentDelimiter)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Used to uncomment a line or selection in code editor
    ''' </summary>
    Public Overridable Sub UncommentLine()
        Try
            SyntaxEditorMain.SelectedView.UncommentLines(SyntaxEditorMain.Document.Language.LineCommentDelimiter)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Auto-formats the document
    ''' </summary>
    Public Overridable Sub FormatDocument()
        ' There is no Try here, so a formatting exception reaches the caller. On success the caret
        ' returns to offset 0 and the editor takes focus.
        Me.SyntaxEditorMain.Document.Language.FormatDocument(Me.SyntaxEditorMain.Document)
        Me.SyntaxEditorMain.Caret.Offset = 0
        Me.SyntaxEditorMain.Focus()
    End Sub

    ''' <summary>
    ''' Reads the tab-size setting straight into Document.TabSize through ByRef copy-in/copy-out and
    ''' enables conversion for future typing. It then replaces every existing tab character with
    ''' TabSize spaces. With TabSize 4, each tab becomes exactly four spaces whatever column it sits
    ''' in.
    ''' </summary>
    Public Sub TabtoSpace()
        UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorSpaces, SyntaxEditorMain.Document.TabSize, 1, 9)
        SyntaxEditorMain.Document.AutoConvertTabsToSpaces = True

        Dim _findReplaceOptions As New FindReplaceOptions
        ' Keeps the user's selection where it was while ReplaceAll runs.
        _findReplaceOptions.ChangeSelection = False
        _findReplaceOptions.FindText = vbTab
        _findReplaceOptions.ReplaceText = New String(" "c, Me.SyntaxEditorMain.Document.TabSize)
        SyntaxEditorMain.Document.FindReplace.ReplaceAll(_findReplaceOptions)
    End Sub
    ''' <summary>
    ''' Returns True only when the indicator was added. It returns False for an empty range, for a
    ''' range that overlaps an existing indicator in the layer, and after a logged exception,
    ''' because a VB Boolean function with no Return yields False. The layer is created on first use
    ''' with the given display priority.
    ''' </summary>
    Friend Function AddSpanIndicator(ByVal layerKey As String, ByVal layerDisplayPriority As Integer, ByVal indicator As SpanIndicator, ByVal textRange As TextRange) As Boolean
        Try
            If textRange.AbsoluteLength = 0 Then Return False

            ' Ensure layer exists
            Dim indicatorLayer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers(layerKey)
            If (indicatorLayer Is Nothing) Then
                indicatorLayer = New SpanIndicatorLayer(layerKey, layerDisplayPriority)
                SyntaxEditorMain.Document.SpanIndicatorLayers.Add(indicatorLayer)
            End If

            ' Check to see if layer already has span indicator with given range
            If indicatorLayer.OverlapsWith(textRange) Then
                Return False
            End If

            ' Add a span indicator
            indicatorLayer.Add(indicator, textRange)

            ' If on a different line, set the caret at the start of the span for
            ' if/for/while lines
            Dim newIndicatorLine As Integer = Me.SyntaxEditorMain.Document.OffsetToPosition(textRange.StartOffset).Line
            ' The caret moves to the span start only when the span is on another line. Stepping
            ' within the line the user is on leaves the caret alone.
            If SyntaxEditorMain.Caret.DocumentPosition.Line <> newIndicatorLine Then
                SyntaxEditorMain.Caret.Offset = textRange.StartOffset
            End If
            Return True
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reuses the single shared find form. It is created only when none exists and otherwise
    ''' retargeted to this editor with the new options. The three search boxes are prefilled from
    ''' the current word or a one-line selection before the requested tab is shown.
    ''' </summary>
    Friend Sub FindReplace(ByVal options As FindReplaceOptions, ByVal startup As FindReplaceStartup)

        Dim _syntaxEditor As SyntaxEditor = SyntaxEditorMain
        If (_syntaxEditor Is Nothing) Then Return

        Try
            If (findReplaceForm Is Nothing) Then
                ' A new form receives the editor, options and startup tab through its constructor.
                ' The later tab selection applies the same startup choice again.
                findReplaceForm = New FindReplaceForm2(_syntaxEditor, options, startup)
            ElseIf (findReplaceForm.SyntaxEditor IsNot _syntaxEditor) Then
                findReplaceForm.SyntaxEditor = _syntaxEditor
                findReplaceForm.Options = options
            Else
                findReplaceForm.Options = options
            End If

            With (SyntaxEditorMain.SelectedView)
                ' With no selection the word at the caret is used. When the caret is not on a
                ' word, the boxes are blanked so an earlier search term is not reused.
                If (.SelectedText = "") Then
                    ' No selection...use the current word
                    findReplaceForm.searchInSelectionCheckBox.Checked = False
                    If (.GetCurrentWordText() <> "") Then
                        findReplaceForm.cbFind1.Text = .GetCurrentWordText()
                        findReplaceForm.cbFind2.Text = .GetCurrentWordText()
                        findReplaceForm.cbFind3.Text = .GetCurrentWordText()
                    Else
                        findReplaceForm.cbFind1.Text = ""
                        findReplaceForm.cbFind2.Text = ""
                        findReplaceForm.cbFind3.Text = ""
                    End If
                ElseIf (.Selection.FirstDocumentPosition.Line = .Selection.LastDocumentPosition.Line) Then
                    ' Single-line selection...use selected text
                    findReplaceForm.searchInSelectionCheckBox.Checked = False
                    findReplaceForm.cbFind1.Text = .SelectedText
                    findReplaceForm.cbFind2.Text = .SelectedText
                    findReplaceForm.cbFind3.Text = .SelectedText
                Else
                    ' Multi-line selection
                    findReplaceForm.searchInSelectionCheckBox.Checked = True
                    findReplaceForm.cbFind1.Text = .GetCurrentWordText()
                    findReplaceForm.cbFind2.Text = .GetCurrentWordText()
                    findReplaceForm.cbFind3.Text = .GetCurrentWordText()
                End If

            End With

            ' Any other startup value leaves the form on whichever tab it last showed.
            Select Case startup
                Case FindReplaceStartup.Find
                    findReplaceForm.tabControl.SelectedTab = findReplaceForm.tabFind
                Case FindReplaceStartup.Replace
                    findReplaceForm.tabControl.SelectedTab = findReplaceForm.tabReplace
                Case FindReplaceStartup.FindInFiles
                    findReplaceForm.tabControl.SelectedTab = findReplaceForm.tabFindInFiles
            End Select

            ' Owned by the parent form so it stays with the application window, and TopMost so it
            ' stays above the editor while searching.
            findReplaceForm.Owner = Me.ParentForm
            findReplaceForm.TopMost = True
            findReplaceForm.Show()

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Overridable so derived editors can open a different help topic.
    ''' </summary>
    Public Overridable Sub InvokeHelp()
        GlobalVars._mainapp.ShowHelpForTopic("Code Editor")
    End Sub

    ''' <summary>
    ''' ShowMenu, HideMenu, RecalcLayout and Cmd_RunScript are empty hooks here. EnterControl and
    ''' StartScript call them, and derived editors supply the behaviour.
    ''' </summary>
    Public Overridable Sub ShowMenu()
    End Sub
    ''' <summary>
    ''' The base version does nothing, so StartScript has no effect unless a derived class overrides
    ''' this.
    ''' </summary>
    Public Overridable Sub Cmd_RunScript(ByVal options As run_options, Optional ByVal range As run_range = run_range.all)

    End Sub
    ''' <summary>
    ''' Runs the whole script, dot-sourced while the tempdotsource setting is on.
    ''' </summary>
    Public Sub StartScript()
        If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.tempdotsource) Then
            Cmd_RunScript(run_options.dotsourced)
        Else
            Cmd_RunScript(run_options.normal)
        End If
    End Sub
    Public Overridable Sub HideMenu()
    End Sub

    Public Overridable Sub RecalcLayout()
    End Sub
#End Region
    ''' <summary>
    ''' Called again after a checkout so the tab image reflects the new read-only state.
    ''' </summary>
    Friend Overridable Function GetIcon() As Image
        If _readonly Then Return My.Resources.document_text_new_locked
        Return My.Resources.document_new
    End Function
    Friend Overridable Function GetDocType() As String
        Return _Type
    End Function

    ''' <summary>
    ''' Intercepts only user edits to a read-only document. The checkout is tried only when a
    ''' source-control plug-in is configured (setup button enabled) and a connection exists (connect
    ''' button disabled). Each failed condition shows a message and cancels the edit. After a
    ''' successful checkout the edit goes ahead, and the file's ReadOnly attribute decides whether
    ''' _readonly stays set.
    ''' </summary>
    Private Sub SyntaxEditorMain_DocumentPreTextChanging(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentPreTextChanging
        If _readonly And Not e.IsProgrammaticTextReplacement Then
            If _parent.UserControlFileSCC1.buttonItemSetup.Enabled Then
                If Not _parent.UserControlFileSCC1.buttonItemConnect.Enabled Then
                    ' The file name is lower-cased before being passed to CheckOutFile.
                    If _parent.UserControlFileSCC1.CheckOutFile(SyntaxEditorMain.Document.Filename.ToLower) Then
                        'check out completed successfully.
                        Dim existingdockindex As Integer = _parent.CheckIfFileOpen(SyntaxEditorMain.Document.Filename)
                        ' The tab icon is refreshed only when the file is found open in a tab. An
                        ' index of -1 means it was not found.
                        If existingdockindex > -1 Then
                            Dim dockitem As DevComponents.DotNetBar.DockContainerItem = _parent.BarMainApp.Items(existingdockindex)
                            ' The attribute mask is nonzero only when the ReadOnly bit is set, and
                            ' VB treats a nonzero value as True in this If.
                            If System.IO.File.GetAttributes(SyntaxEditorMain.Document.Filename) And FileAttributes.ReadOnly Then
                                _readonly = True
                            Else
                                _readonly = False
                            End If
                            dockitem.Image = GetIcon()
                        End If
                    Else
                        DevComponents.DotNetBar.MessageBoxEx.Show(_parent, "Automatic checkout failed." + vbCrLf + vbCrLf + "Check to make sure that you are connected to the correct Source Control database" + vbCrLf + "and the file you are editing is under Source Control.", "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                    End If
                Else
                    DevComponents.DotNetBar.MessageBoxEx.Show(_parent, "Automatic checkout of a source-controlled file is not supported" + vbCrLf + "unless you are connected to a Source Control database." + vbCrLf + vbCrLf + "Make sure you are connected using the Source Control tool window.", "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                End If
            Else
                DevComponents.DotNetBar.MessageBoxEx.Show(_parent, "Automatic checkout of a source-controlled file is not supported" + vbCrLf + "unless you have a configured Source Control plug-in." + vbCrLf + vbCrLf + "Make sure you have a configured Source Control plug-in by using the Source Control Settings in PowerShellPlus Options.", "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs after every text change. It flags breakpoint updates when lines are added or removed,
    ''' closes the member list in one case, clears error marks, defers caret placement after snippet
    ''' insertion, and updates the change flags.
    ''' </summary>
    Public Sub SyntaxEditorMain_DocumentTextChanged(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentTextChanged
        Try
            ' The document text has changed programmatically or by the user
            If e.Modification.LinesDeleted > 0 Or e.Modification.LinesInserted > 0 Then
                _updateBreakpoint = True
            End If
            ' When the list's first item has one of the image indexes checked here, deleting a "-"
            ' closes the list unless the word at the caret still contains a "-".
            If SyntaxEditorMain.IntelliPrompt.MemberList.Visible AndAlso SyntaxEditorMain.IntelliPrompt.MemberList.Count > 0 Then
                If SyntaxEditorMain.IntelliPrompt.MemberList(0).ImageIndex = 10 OrElse SyntaxEditorMain.IntelliPrompt.MemberList(0).ImageIndex = 8 OrElse SyntaxEditorMain.IntelliPrompt.MemberList(0).ImageIndex = 9 OrElse SyntaxEditorMain.IntelliPrompt.MemberList(0).ImageIndex = -1 Then
                    If e.Modification.DeletedText = "-" AndAlso Not SyntaxEditorMain.SelectedView.GetCurrentWordText.Contains("-") Then
                        SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
                    End If
                End If
            End If

            ' Typing only whitespace keeps the existing squiggles. For example, inserting "  "
            ' leaves them, while inserting "x" clears them along with the last error message.
            If e.Modification.InsertedText.Trim <> "" Then
                _lasterrmsg = ""
                ClearSquiggleLine()
            End If

            ' The caret cannot be placed safely during the change event, so the snippet's start
            ' line is recorded and TimerSnippetInserted moves the caret on its next tick.
            If e.Modification.Type = ActiproSoftware.SyntaxEditor.DocumentModificationType.InsertTextSnippet Then

                _snippetstartline = SyntaxEditorMain.Document.OffsetToPosition(e.Modification.StartOffset).Line
                ' start a timer to reset the cursor to end of line
                TimerSnippetInserted.Enabled = True

            ElseIf e.Modification.Type = ActiproSoftware.SyntaxEditor.DocumentModificationType.InsertCodeCompletionMemberInsertion Then
            End If
            _ScriptHasChanged = True
            ' Latched once: after _isDirty is True, later changes do not touch it.
            If _isDirty = False And SyntaxEditorMain.Document.Modified = True Then
                _isDirty = True
            End If
            If SyntaxEditorMain.IntelliPrompt.SmartTag.Count > 0 Then
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    Friend Sub SyntaxEditorMain_CodeSnippetDeactivated(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.CodeSnippetEventArgs) Handles SyntaxEditorMain.CodeSnippetDeactivated
        Try
            PanelExitInput.Visible = False
            If Not e.Cancel AndAlso Me._snippetstartline <> -1 Then
                If e.CodeSnippet.CodeKind IsNot Nothing Then
                    Dim i As Integer = e.CodeSnippet.CodeKind
                    'v8.2.8101.2 fix
                    If i >= 0 Then i += _snippetstartline
                    ' The inner Try logs an out-of-range line without skipping the reset of
                    ' _snippetstartline below.
                    Try
                        SyntaxEditorMain.Caret.Offset = SyntaxEditorMain.Document.Lines(i).EndOffset
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                End If
                Me._snippetstartline = -1
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saved for TimerSnippetInserted_Tick, which runs after the snippet text is in the document.
    ''' </summary>
    Friend Sub SyntaxEditorMain_CodeSnippetActivating(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.CodeSnippetEventArgs) Handles SyntaxEditorMain.CodeSnippetActivating
        _codekind = e.CodeSnippet.CodeKind
    End Sub
    ''' <summary>
    ''' Disabled first so the timer fires only once per insertion. A _codekind of 0 or less leaves
    ''' the caret where the snippet put it.
    ''' </summary>
    Friend Sub TimerSnippetInserted_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSnippetInserted.Tick
        TimerSnippetInserted.Enabled = False
        Try
            If _codekind > 0 Then
                SyntaxEditorMain.Caret.Offset = SyntaxEditorMain.Document.Lines(_codekind + _snippetstartline).EndOffset
            End If
            _codekind = 0
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until the global snippet set has been loaded.
    ''' </summary>
    Friend Sub InsertSnippet()
        If PSP.GlobalVars._PSCodeSnippets IsNot Nothing Then
            SyntaxEditorMain.IntelliPrompt.CodeSnippets.ShowInsertSnippetPopup(SyntaxEditorMain.Caret.Offset, "Insert Code Snippet:", PSP.GlobalVars._PSCodeSnippets, CodeSnippetTypes.Expansion)
        End If
    End Sub

    ''' <summary>
    ''' Only the first snippet defined in the file is activated, at the caret, and there is no Try
    ''' around the load.
    ''' </summary>
    Friend Sub InsertSnippetFile(ByVal path As String)
        Dim csnippet As CodeSnippet = CodeSnippet.LoadFromXml(path, False)(0)
        SyntaxEditorMain.IntelliPrompt.CodeSnippets.Activate(csnippet, SyntaxEditorMain.Caret.Offset, 0)
    End Sub

    ''' <summary>
    ''' Shortcut keys that are pre-handled
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub SyntaxEditorMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SyntaxEditorMain.KeyUp
        ' Modifier tests use exact equality, so Ctrl+Shift+S does not count as ctrlPressed and
        ' does not save. Any selected text skips every shortcut here.
        Try

            If Me.SyntaxEditorMain.SelectedView.SelectedText <> "" Then Exit Sub 'if selection then exit
            Dim shiftPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = Keys.Shift)
            Dim ctrlPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = Keys.Control)
            Dim shiftAltPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = (Keys.Shift Or Keys.Alt))

            ' And binds tighter than Or in VB, so this reads as (Tab with Shift) Or (Space with
            ' Ctrl). Both are only marked handled.
            If e.KeyCode = Keys.Tab And shiftPressed Or e.KeyCode = Keys.Space And ctrlPressed Then
                e.Handled = True
            ElseIf e.KeyCode = Keys.S And ctrlPressed Then
                'CtrlS and CtrlO shortcuts moved here to handle possible focus problems in UserControlEditorBase descendants
                e.Handled = True
                Dim error1 As String = ""
                ' A failed save with an empty error string returns silently. Only a non-empty
                ' message is shown.
                If Not _parent.SaveCurrentDoc(False, error1) Then
                    If error1 <> "" Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(error1, "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.O And ctrlPressed Then
                e.Handled = True
                _parent.OpenFileWithDialog()
                Exit Sub
            ElseIf e.KeyCode = Keys.PageDown And ctrlPressed Then
                'handled by the jump to next tab and previous tab commands
                Exit Sub
            ElseIf e.KeyCode = Keys.PageUp And ctrlPressed Then
                'handled by the jump to next tab and previous tab commands
                Exit Sub
            ElseIf e.KeyCode = Keys.F1 And Not ctrlPressed And Not shiftAltPressed Then
                InvokeHelp()
                Exit Sub
            ElseIf e.KeyCode = Keys.F11 AndAlso PSP.GlobalVars._PSCodeSnippets IsNot Nothing Then
                SyntaxEditorMain.IntelliPrompt.CodeSnippets.ShowInsertSnippetPopup(SyntaxEditorMain.Caret.Offset, "Insert Code Snippet:", PSP.GlobalVars._PSCodeSnippets, CodeSnippetTypes.Expansion)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows this control's own menu on right-click, but only when the hit test reports the click
    ''' over the selection. Cut and Copy are enabled by whether text is selected, and Paste by
    ''' whether the view can paste.
    ''' </summary>
    Public Overridable Sub SyntaxEditorMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SyntaxEditorMain.MouseClick


        If e.Button = MouseButtons.Right Then

            Dim part As SyntaxEditorHitTestTarget = SyntaxEditorMain.HitTest(e.Location).Target
            If part = SyntaxEditorHitTestTarget.DocumentSelection Then
                Dim p As Point = e.Location
                PasteToolStripMenuItemBase.Enabled = Me.SyntaxEditorMain.SelectedView.CanPaste
                Dim selected As Boolean = (Me.SyntaxEditorMain.SelectedView.SelectedText <> "")
                Me.CopyToolStripMenuItemBase.Enabled = selected
                Me.CutToolStripMenuItemBase.Enabled = selected
                Me.ContextMenuStripBase.Show(Me, p)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Stops the pending caret move so the caret stays in the snippet field being edited. The exit
    ''' button is then pinned to the editor's top-right corner.
    ''' </summary>
    Friend Sub SyntaxEditorMain_CodeSnippetFieldActivated(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.CodeSnippetFieldEventArgs) Handles SyntaxEditorMain.CodeSnippetFieldActivated
        TimerSnippetInserted.Enabled = False
        'move exit button to top of page
        PanelExitInput.Top = SyntaxEditorMain.Top
        PanelExitInput.Left = SyntaxEditorMain.Right - PanelExitInput.Width
        PanelExitInput.Visible = True
    End Sub

    ''' <summary>
    ''' Keeps the exit button at the editor's top edge after a resize, but only while it is visible.
    ''' </summary>
    Friend Sub SyntaxEditorMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.Resize
        If PanelExitInput IsNot Nothing AndAlso PanelExitInput.Visible Then
            PanelExitInput.Top = SyntaxEditorMain.Top
        End If
    End Sub
    ''' <summary>
    ''' Fires once, then disables itself, and gives the editor focus.
    ''' </summary>
    Friend Sub TimerFocusEditor_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerFocusEditor.Tick
        TimerFocusEditor.Enabled = False
        SyntaxEditorMain.Focus()
    End Sub
    ''' <summary>
    ''' Reuses the "syntaxerror" layer if the document has one, otherwise creates it with display
    ''' priority 100. ErrorLayer must be set this way before AddSquiggleLine is called.
    ''' </summary>
    Sub AddErrorLayer()
        ErrorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers.Item("syntaxerror")
        If ErrorLayer Is Nothing Then
            ErrorLayer = New SpanIndicatorLayer("syntaxerror", 100)
            SyntaxEditorMain.Document.SpanIndicatorLayers.Add(ErrorLayer)
        End If
    End Sub
    Delegate Sub _AddErrorIndicator()
    ''' <summary>
    ''' Queues AddErrorIndicatorLine on the control's UI thread with BeginInvoke, so it can be
    ''' called from any thread. It returns before the squiggles are drawn.
    ''' </summary>
    Friend Sub AddErrorIndicator()
        Me.BeginInvoke(New _AddErrorIndicator(AddressOf AddErrorIndicatorLine))
    End Sub
    ''' <summary>
    ''' Mark the error lines with a squiggle line
    ''' </summary>
    Friend Sub AddErrorIndicatorLine()
        Try
            ClearSquiggleLine()
            For Each ei As ErrorItem In _ErrorList
                Dim errCol As Integer = 0
                Dim errLen As Integer = 0
                If ei._Column > 0 Then
                    'mark the error area with squiggle line
                    errCol = SyntaxEditorMain.Document.Lines(ei._line - 1).StartOffset + ei._Column
                    errLen = 1

                Else
                    errCol = SyntaxEditorMain.Document.Lines.Item(ei._line - 1).StartOffset
                    errLen = SyntaxEditorMain.Document.Lines.Item(ei._line - 1).EndOffset - errCol
                End If
                ' An error range starting at document offset 0 is skipped.
                If errCol > 0 Then
                    ' Clamps a start past the end to the last character. In a 100-character
                    ' document, an errCol of 100 becomes 99.
                    If errCol >= SyntaxEditorMain.Document.Length Then errCol = SyntaxEditorMain.Document.Length - 1

                    AddSquiggleLine(errCol, errLen)
                End If
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    'Add Current Line Mark to the editor to show the current line in debug mode.
    Delegate Sub _AddIndicator(ByVal startoffset As Integer, ByVal endoffset As Integer)
    ''' <summary>
    ''' Called for debug stops. It is ignored while the application is exiting, and otherwise queues
    ''' AddIndicatorLine on the UI thread with the same two values.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Sub AddIndicator(ByVal startoffset As Integer, ByVal endoffset As Integer)

        Try
            If GlobalVars._isExiting Then Return
            Me.BeginInvoke(New _AddIndicator(AddressOf AddIndicatorLine), startoffset, endoffset)

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ' Highlights the current statement in debug mode
    <DoNotObfuscate()> _
    Friend Sub AddIndicatorLine(ByVal start As Integer, ByVal length As Integer)
        ' Clears any previous current-statement mark, then adds the new one with priority 300
        ' through AddSpanIndicator, which also moves the caret when the line changes. It expands
        ' folded code around the range, scrolls to it, and gives focus to the console input or to
        ' the editor.
        Try
            _doShowBusy = False
            _istouched = True
            Dim laststart As Integer
            Dim lastlength As Integer

            If SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement") IsNot Nothing Then

                ' Only the current-statement layer is cleared. Error and breakpoint marks stay as
                ' they are.
                SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
                If laststart = start And lastlength = length Then
                    SyntaxEditorMain.Refresh()
                    Thread.Sleep(10)
                Else
                    laststart = start
                    lastlength = length
                End If
            End If
            Try
                'v8.2.8101.2 - Fixed indicator for lines ending with comments
                If length <= 0 Then
                    ' For example, start 50 with length 0 becomes the range 49..50, marking the
                    ' character just before the given start.
                    length = 1
                    start -= 1
                End If
                Dim currentRange As New TextRange(start, start + length)
                AddSpanIndicator("Current statement", 300, New CustomSpanIndicator, currentRange)
                SyntaxEditorMain.Document.Outlining.EnsureVisible(currentRange)
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try

            SyntaxEditorMain.Refresh()
            SyntaxEditorMain.SelectedView.EnsureVisible(start, False)
            ' While console input is active, focus goes back to the console so typing continues
            ' there.
            If GlobalVars.consoleInput Then
                GlobalVars._mainapp.ct.p1.Focus()
            Else
                SyntaxEditorMain.Focus()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Mark an error line in red
    ''' </summary>
    ''' <param name="start"></param>
    ''' <param name="length"></param>
    ''' <remarks></remarks>
    Public Sub AddSquiggleLine(ByVal start As Integer, ByVal length As Integer)
        Dim _syntaxErrorIndicator As New SyntaxErrorSpanIndicator()

        Try

            'v8.2.8101.2 Fixed indicator for lines ending with comments
            If length <= 0 Then
                length = 1
                start -= 1
            End If
            Dim debugleft As New TextRange(start, start + length)
            If Not ErrorLayer.OverlapsWith(debugleft) Then
                ErrorLayer.Add(_syntaxErrorIndicator, debugleft)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Clear the Error indicator line
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearSquiggleLine()
        If SyntaxEditorMain.Document.SpanIndicatorLayers.Item("syntaxerror") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers.Item("syntaxerror").Clear()
        End If
    End Sub
    Delegate Sub _ClearIndicatorsInvoke()
    ''' <summary>
    ''' Queues removal of the current-statement mark on the UI thread. Like AddIndicator, it returns
    ''' before the work is done.
    ''' </summary>
    Friend Sub ClearIndicatorsInvoke()
        Me.BeginInvoke(New _ClearIndicatorsInvoke(AddressOf PRV_ClearIndicatorsInvoke))
    End Sub
    Friend Sub PRV_ClearIndicatorsInvoke()
        If SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Clear()
        End If
    End Sub

    ''' <summary>
    ''' Thin clipboard wrappers used by the context-menu handlers below.
    ''' </summary>
    Public Sub SyntaxEditorMainPaste()
        SyntaxEditorMain.SelectedView.PasteFromClipboard()
    End Sub
    Public Sub SyntaxEditorMainCut()
        SyntaxEditorMain.SelectedView.CutToClipboard()
    End Sub
    Public Sub SyntaxEditorMainCopy()
        SyntaxEditorMain.SelectedView.CopyToClipboard()
    End Sub

    ''' <summary>
    ''' Opens the shared find form on its Find tab with default options.
    ''' </summary>
    Public Sub SyntaxEditorMainFindReplace()
        Dim _m_findReplaceOptions As New FindReplaceOptions
        Me.FindReplace(_m_findReplaceOptions, FindReplaceStartup.Find)
    End Sub

    <DoNotObfuscate()> _
    Public Sub ToggleBreakpoint()
        If PSP.GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
            Return
        End If

        If SyntaxEditorMain.SelectedView.CurrentDocumentLine.SpanIndicators.Contains("Breakpoint") Then
            ' Relies on the breakpoint indicator being the first span indicator on that line.
            Dim ci As CustomBreakpointSpanIndicator = CType(SyntaxEditorMain.Document.Lines(SyntaxEditorMain.Caret.DocumentPosition.Line).SpanIndicators.Item(0), CustomBreakpointSpanIndicator)
            RemovePsBreakpoint(ci.psid)
        Else
            Dim linelength As Integer = SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Length

            If linelength > 0 Then
                Dim line As Integer = SyntaxEditorMain.Caret.DocumentPosition.Line
                With SyntaxEditorMain.Document.Lines(line)
                    If Not PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.suspended Then
                        Dim ext As String = SyntaxEditorMain.Document.Filename
                        ' The extension test is case-sensitive, so a name ending in ".PS1" does
                        ' not pass it.
                        If Not (ext.EndsWith(".ps1") Or ext.EndsWith(".psm1")) Then Return
                        Dim ci As New CustomBreakpointSpanIndicator
                        SetPsId(SyntaxEditorMain.Caret.DocumentPosition.Line + 1)

                    Else
                        ShowDebugtip(line)
                    End If
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the breakpoint's line in the global dictionary by file name and then psid. It asks
    ''' the breakpoint panel for every breakpoint ID on that line and removes them all in one
    ''' remove-psbreakpoint call. It returns True when ExecuteUI returns a collection, and False
    ''' when it returns Nothing or an exception is logged.
    ''' </summary>
    Function RemovePsBreakpoint(ByVal psid As Integer) As Boolean
        Try
            'Get Multiple breakpoint From UserControlBreakpoint1
            Dim filename As String = SyntaxEditorMain.Document.Filename
            Dim AllBreakpointID As String

            AllBreakpointID = GlobalVars._mainapp.UserControlBreakpoint1.CheckMultipleBreakpointSet(GlobalVars.breakpintDictionary(filename).Item(psid).Line, filename)

            Dim pso As Collection(Of PSObject) = _parent.ExecuteUI("remove-psbreakpoint -id " & AllBreakpointID)
            If pso Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Records this editor as the one to update before running set-psbreakpoint. Single quotes in
    ''' the path are doubled, as PowerShell single-quoted strings require, so a file named a'b.ps1
    ''' is passed as 'a''b.ps1'. The line number must be 1-based.
    ''' </summary>
    Function SetPsId(ByVal line As Integer) As Boolean
        Try
            GlobalVars.BreakpointUpdateEditor = Me
            Dim pso As Collection(Of PSObject) = _parent.ExecuteUI("set-psbreakpoint -script '" & Replace(SyntaxEditorMain.Document.Filename, "'", "''") & "' -line " & line)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Replaces the tooltip with a new warning balloon, placed 10 pixels in and at the bottom of
    ''' the line's first character. The second Show keeps it up for 8000 ms.
    ''' </summary>
    Public Sub ShowDebugtip(ByVal line As Integer)
        If ToolTip1.Active Then
            ToolTip1.Hide(Me.SyntaxEditorMain)
        End If
        ToolTip1 = New ToolTip
        Dim offset As Integer = SyntaxEditorMain.Document.Lines(line).StartOffset
        ToolTip1.Active = False
        ToolTip1.IsBalloon = True
        ToolTip1.ToolTipTitle = "Debugger Warning"
        ToolTip1.ToolTipIcon = Windows.Forms.ToolTipIcon.Warning
        Dim rect As Rectangle = SyntaxEditorMain.SelectedView.GetCharacterBounds(offset)

        ToolTip1.Show("Setting of breakpoints is not allowed during debugging session", Me.SyntaxEditorMain, 10, rect.Bottom)
        ToolTip1.Active = True
        ToolTip1.Show("Setting of breakpoints is not allowed during debugging session", Me.SyntaxEditorMain, 10, rect.Bottom, 8000)

    End Sub
    ''' <summary>
    ''' Same toggle as the caret version, but for a given zero-based line. -1 and indexes past the
    ''' last line are ignored.
    ''' </summary>
    Public Sub ToggleBreakpoint(ByVal line As Integer)
        If PSP.GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
            Return
        End If

        If line = -1 Then Exit Sub
        If line > SyntaxEditorMain.Document.Lines.Count - 1 Then Exit Sub

        If SyntaxEditorMain.Document.Lines.Item(line).SpanIndicators.Contains("Breakpoint") Then
            Dim ci As CustomBreakpointSpanIndicator = CType(SyntaxEditorMain.Document.Lines.Item(line).SpanIndicators.Item(0), CustomBreakpointSpanIndicator)
            RemovePsBreakpoint(ci.psid)

        Else
            Dim linelength As Integer = SyntaxEditorMain.Document.Lines.Item(line).Text.Length

            If linelength > 0 Then
                With SyntaxEditorMain.Document.Lines.Item(line)
                    Dim ext As String = SyntaxEditorMain.Document.Filename
                    ' An unsaved document has no file name. The tab whose editor shares this
                    ' _mytempname supplies its caption instead, so the extension check can still
                    ' pass.
                    If ext = "" Then
                        For Each di As DevComponents.DotNetBar.BaseItem In GlobalVars._mainapp.BarMainApp.Items
                            If TryCast(di, DevComponents.DotNetBar.DockContainerItem).Control.Controls.Count > 0 Then
                                If TryCast(TryCast(di, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase) IsNot Nothing Then
                                    If TryCast(TryCast(di, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase)._mytempname = Me._mytempname Then
                                        ext = di.ToString
                                        ' A trailing "*" is dropped from the caption, so
                                        ' "script.ps1*" is checked as "script.ps1".
                                        If ext.EndsWith("*") Then
                                            ext = ext.Substring(0, ext.Length - 1)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If Not PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.suspended Then
                        If Not (ext.EndsWith(".ps1") Or ext.EndsWith(".psm1")) Then Return
                        SetPsId(line + 1)
                    Else
                        ShowDebugtip(line)
                    End If
                End With
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike the breakpoint methods, the line here is compared as line - 1. Passing 5 clears the
    ''' bookmark on line index 4. Only the first matching bookmark is cleared before returning.
    ''' </summary>
    Public Sub RemoveToggleBookmark(ByVal line As Integer)
        If PSP.GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
            Return
        End If

        If line = -1 Then Exit Sub
        If line > SyntaxEditorMain.Document.Lines.Count - 1 Then Exit Sub

        For Each li As ActiproSoftware.SyntaxEditor.LineIndicator In SyntaxEditorMain.Document.LineIndicators
            If li.DocumentLineIndex = line - 1 And li.Name = "Bookmark" Then
                SyntaxEditorMain.Document.Lines(line - 1).LineIndicators.Clear(ActiproSoftware.SyntaxEditor.BookmarkLineIndicator.DefaultName)
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes only the editor's breakpoint indicator on a zero-based line. No PowerShell command
    ''' is run.
    ''' </summary>
    Public Sub RemoveToggleBreakpoint(ByVal line As Integer)
        If PSP.GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
            Return
        End If

        If line = -1 Then Exit Sub
        If line > SyntaxEditorMain.Document.Lines.Count - 1 Then Exit Sub


        If SyntaxEditorMain.Document.Lines.Item(line).SpanIndicators.Contains("Breakpoint") Then
            SyntaxEditorMain.Document.Lines.Item(line).SpanIndicators.Clear("Breakpoint")
        End If
    End Sub
    ''' <summary>
    ''' Ends snippet field editing, which in turn raises CodeSnippetDeactivated and hides this
    ''' button.
    ''' </summary>
    Private Sub ButtonExitInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonExitInput.Click
        SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
    End Sub
    ''' <summary>
    ''' Ctrl plus the wheel zooms the editor in 3-point steps. Growth stops once the size reaches
    ''' 36, so 34 or 35 still grow to 37 or 38. Shrinking stops at 8 or below, so a size of 9 can
    ''' still drop to 6.
    ''' </summary>
    Private Sub UserControlEditorBase_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Select Case System.Windows.Forms.Control.ModifierKeys
            Case Keys.Control
                If e.Delta > 0 Then
                    If SyntaxEditorMain.Font.Size >= 36 Then Return
                    SyntaxEditorMain.Font = New System.Drawing.Font(SyntaxEditorMain.Font.Name, SyntaxEditorMain.Font.Size + 3, SyntaxEditorMain.Font.Style)
                    SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font(SyntaxEditorMain.Font.Name, SyntaxEditorMain.Font.Size + 3, SyntaxEditorMain.Font.Style)
                Else
                    If SyntaxEditorMain.Font.Size <= 8 Then Return
                    SyntaxEditorMain.Font = New System.Drawing.Font(SyntaxEditorMain.Font.Name, SyntaxEditorMain.Font.Size - 3, SyntaxEditorMain.Font.Style)
                    SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font(SyntaxEditorMain.Font.Name, SyntaxEditorMain.Font.Size - 3, SyntaxEditorMain.Font.Style)
                End If
        End Select
    End Sub

    Private Sub CopyToolStripMenuItemBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItemBase.Click
        SyntaxEditorMainCopy()
    End Sub

    Private Sub CutToolStripMenuItemBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItemBase.Click
        SyntaxEditorMainCut()
    End Sub

    Private Sub PasteToolStripMenuItemBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItemBase.Click
        SyntaxEditorMainPaste()
    End Sub

    Private Sub RunToolStripMenuItemBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItemBase.Click
        ' Sends the document to the editor's print routine.
        SyntaxEditorMain.Print(True, True)
    End Sub

    ''' <summary>
    ''' With no selection and exactly Ctrl held, Ctrl+Space tries to expand a snippet shortcut at
    ''' the caret. The key is marked handled only when a shortcut matched.
    ''' </summary>
    Public Overridable Sub SyntaxEditorMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SyntaxEditorMain.KeyDown
        Dim shiftPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = Keys.Shift)
        Dim ctrlPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = Keys.Control)
        Dim ctrlShiftPressed As Boolean = (System.Windows.Forms.Control.ModifierKeys = (Keys.Shift Or Keys.Control))

        If Me.SyntaxEditorMain.SelectedView.SelectedText <> "" Then Exit Sub 'if selection then exit
        If e.KeyCode = Keys.Space And ctrlPressed Then
            If SyntaxEditorMain.IntelliPrompt.CodeSnippets.CheckForCodeSnippetShortcut(GlobalVars._PSCodeSnippets) Then
                e.Handled = True
            End If
        End If
    End Sub

End Class
