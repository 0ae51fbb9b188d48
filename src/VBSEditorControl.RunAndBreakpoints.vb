' Runs, steps and breakpoints VBScript in the syntax editor, and handles the editing helpers
' around them. Cmd_RunScript saves the document, or the selection or caret range, to a file and
' starts it with cscript.exe through the parent's command runner. StepOut and DoNextBreak then
' drive a paused run by clearing the "Current statement" highlight and disabling the editor until
' the host reports again. HandleMemberlist resolves the object under the caret through the parser
' and type-library helpers, then either shows a member list or explains in the status bar why it
' cannot. FormatDocument and RemoveComments share the keytoken/keytokenoffset fields to put the
' caret and scroll position back after the text changes.
Imports Microsoft.Data
Imports Microsoft.Data.Schema.ScriptDom
Imports Microsoft.Data.Schema.ScriptDom.Sql
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Web
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DevComponents.DotNetBar
Imports System.Reflection
Imports System.Diagnostics
Imports DevComponents.Editors
Imports DevComponents.AdvTree
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports ActiproSoftware
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.IntelliPrompt
Imports ActiproSoftware.WinUICore
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports CommunityScripts

Partial Friend Class VBSEditorControl
  Inherits UserControlEditorBase

  ''' <summary>
  ''' Margin mark colours saved before a selection run recolours each line, indexed by document line
  ''' index.
  ''' </summary>
  Private _linecolors() As Color
  ''' <summary>
  ''' True after the last run executed only the selected text rather than the whole document.
  ''' </summary>
  Private _isSelectionRun As Boolean
  Private _isExecuting As Boolean
  ''' <summary>
  ''' Used here only to turn a variant type code from the parser into a readable type name for the
  ''' "not an object" status message.
  ''' </summary>
  Private _typelibgenerator As New PSP.Components.EditorVBS.cTypelibGenerator
  ''' <summary>
  ''' Parses the expression before the caret into a token chain for member-list lookup.
  ''' </summary>
  Private _helper As New PSP.Components.EditorVBS.cVBScriptParse


  ''' <summary>
  ''' When a run goes through a temporary copy, this holds the document's Modified flag as it was
  ''' before the copy was made.
  ''' </summary>
  Private _ismodifiedscript As Boolean
  ''' <summary>
  ''' The document's real file name, kept while Document.Filename points at the temporary copy.
  ''' </summary>
  Private _isOldFileName As String
  ''' <summary>
  ''' Set when the run used a temporary copy, so the real document is not marked as saved.
  ''' </summary>
  Private _iscopyscript As Boolean
  ''' <summary>
  ''' Extra command-line text appended after the script path when running.
  ''' </summary>
  Private _txtArgument As String

  ''' <summary>
  ''' Reset to False at the start of every run.
  ''' </summary>
  Private _skipmodification As Boolean

  ''' <summary>
  ''' Resolves the object left of the caret and shows its members. If it cannot, it writes an
  ''' explanation to the status bar. The offset and length are passed straight to DoMemberlist.
  ''' </summary>
  Private Sub HandleMemberlist(Optional ByVal offset As Long = 0, Optional ByVal length As Long = 0)

    Dim xmlInfo As PSP.Components.EditorVBS.cXMLInfo
    ' Guards against a second call while one is still working. That second call shows a wait
    ' message and clears the flag instead of running.
    Static reentranceflag As Boolean = False

#If DEBUG = False Then
    ' In release builds any runtime error moves on to the next statement, so a failed lookup ends
    ' quietly instead of throwing.
    On Error Resume Next
#End If

    If reentranceflag Then
      MessageBoxEx.Show("Please wait a moment...")
      reentranceflag = False
      Exit Sub
    End If
    reentranceflag = True

    Dim col As Collection
    Dim p As PSP.Components.EditorVBS.cParsePositionInfo

    Dim cur As Long

    ' Parsing starts at the start of the token at the caret, not at the caret offset itself.
    cur = SyntaxEditorMain.SelectedView.GetCurrentToken.StartOffset
    p = _helper.ParseFromPosition(SyntaxEditorMain.Document, cur, False)
    ' When HandleError reports a parse problem, the method stops. The flag is cleared first so
    ' later calls are not blocked.
    If Me.HandleError(p) Then
      reentranceflag = False
      Exit Sub
    End If

    ' The parsed chain of tokens, stored in a 1-based VB Collection. The col.Item(col.Count) calls
    ' below read its last token.
    col = p.Data

    If col.Count = 0 Then

      reentranceflag = False
      Exit Sub
    End If

    xmlInfo = Me.GetObjectInfo(col, "")

    If (xmlInfo Is Nothing) Then
      reentranceflag = False
      Exit Sub

    End If

    ' Only a lookup with no error reaches the member list. Every other error kind only writes a
    ' status message.
    If xmlInfo.ErrorNumber = PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoError Then

      DoMemberlist(xmlInfo.Data, offset, length, xmlInfo.UsedInterface, False)

    Else

      Dim type As String
      Dim val As String
      Select Case xmlInfo.ErrorNumber
        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorDeclare

          'object declared by declare
          WriteStatus( _
              String.Format("This object is defined by DECLARE in line {0}." _
                     + "|The DECLARE information is not sufficient to define the object." _
                           + "|Therefore, no properties and methods will be available.", _
                            SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownADSIClass

          'Unknown adsi-class
          WriteStatus( _
              String.Format("This object is defined by ADSI in line {0}." _
                            + "|However, the specified ADSI class ""{1}"" is unknown." _
                            + "|Therefore, no properties and methods will be available.", _
                            SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1, xmlInfo.ErrorData), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidMoniker

          'unknown moniker
          WriteStatus( _
              String.Format("This object is defined by GetObject in line {0}." _
                          + "|However, the specified moniker ""{1}"" is unknown." _
                          + "|Therefore, no properties and methods will be available.", _
                          SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1, xmlInfo.ErrorData), 1, "")


        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorInvalidPID

          'unknown pid
          WriteStatus( _
              String.Format("This object is defined by CreateObject in line {0}." _
                            + "|However, the specified PID (Programmatic Identifier) ""{1}"" is unknown." _
                            + "|Therefore, no properties and methods will be available.", _
                            SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1, xmlInfo.ErrorData), 1, "")


        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoEnumerator

          'Object does not return another object
          WriteStatus( _
              String.Format("Object ""{0}"" in line {1} does not return an object." _
                           + "|Therefore, you cannot access any properties or methods using ""."",|" _
                           + "except if the object is a variable array that stores objects.", _
                           SyntaxEditorMain.Document.GetTokenText(xmlInfo.ErrorToken), SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoMember

          'Member is not known
          WriteStatus( _
              String.Format("""{0}"" ist unbekannt.", xmlInfo.ErrorData), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoMoniker

          'not a moniker
          WriteStatus( _
              String.Format("This object is defined by GetObject in line {0}." _
                          + "|However, you specified an invalid moniker." _
                          + "|Therefore, no properties and methods will be available.", _
                           SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1), 1, "")


        ' Unlike the other cases, this WriteStatus call passes only the message text.
        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorEnum

          'object is an enumeration
          WriteStatus( _
              String.Format("This object returns an enumeration of type ""{0}""." _
                          + "|You can access this enumeration for example by performing a comparison with ""=""." _
                          + "|You may not use a ""."" however since the object does not return properties or methods." _
                          + "|Replace ""."" by ""=""!", xmlInfo.ErrorData))

        ' For this error kind, ErrorData holds a numeric type code. The messages below treat 24 as
        ' a procedure with no result and 12 as a Variant. Any other code is named through the
        ' type-library generator.
        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoObject

          'this is no object so find type
          If CDbl(xmlInfo.ErrorData) = 24 Then

            'this is a procedure and does not return a value
            type = SyntaxEditorMain.Document.GetTokenText(col.Item(col.Count))
            WriteStatus( _
                String.Format("""{0}"" is a procedure and does not return a result." _
                                + "|Therefore, you may not access the result using ""."".", type), 1, "")

          ElseIf CDbl(xmlInfo.ErrorData) = 12 Then
#If DEBUG = False Then
            ' Reading the last token's text can fail here, so it runs under Resume Next and falls
            ' back to a generic name when Err is set.
            On Error Resume Next
#End If
            type = SyntaxEditorMain.Document.GetTokenText(col.Item(col.Count))
            If Err.Number <> 0 Then
              type = "Item/Enumeration"
            End If
#If DEBUG = False Then
            ' This also turns off Resume Next for the rest of the method.
            On Error GoTo 0
#End If

            WriteStatus( _
                String.Format("""{0}"" returns data of type ""Variant""." _
                            + "|It is not possible to determine if this result is an object." _
                            + "|Trying to access object properties and methods using ""."" will fail." _
                            + "|You can evaluate this variable type at run-time  using ""DECLARE"".", type), 1, "")

          Else
            val = String.Format("The variable you are accessing is no object but a variable of type {0}." _
                                + "|Therefore, you may not access properties or methods using ""."".", _
                                Me._typelibgenerator.GetVarType(xmlInfo.ErrorData, ""))

            WriteStatus(val, 1, "")

          End If

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorNoPID

          'no pid given
          WriteStatus( _
              String.Format("This object is defined by CreateObject in line {0}." _
                            + "|However, you did not specify a PID (Programmatic Identifier)." _
                            + "|Therefore, no properties and methods will be available.", _
                            SyntaxEditorMain.Document.OffsetToPosition(xmlInfo.ErrorToken.StartOffset).Line + 1), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownObject

          'unknown object -> maybe the call was in a seperate file (with include for example)
          'so the function found the class and stopped. In this case tell user to define
          'the variable using a declare
          WriteStatus( _
              String.Format("This object is of type ""{0}"" and unknown." _
         + "|Please use ""DECLARE"" to evaluate the object at run-time.", xmlInfo.ErrorData), 1, "")

        Case PSP.Components.EditorVBS.cXMLInfo.ErrorKind.errorUnknownWMIClass

          'unknown wmi class
          WriteStatus( _
             String.Format("The requested WMI-class ""{0}"" could not be found on this computer." _
                          + "|Either, this class is not available on your computer," _
                          + "|you misspelled the wmi class name or you connected to the wrong WMI namespace.", xmlInfo.ErrorData), 1, "")


      End Select

    End If
    ' Every normal exit path clears the flag, so the next request is accepted.
    reentranceflag = False


  End Sub

  ''' <summary>
  ''' Leaves the paused run. It restores the source being waited on, marks step-out, sets the host's
  ''' exit flag, removes the current-statement highlight, locks the editor and then sends "exit" to
  ''' the host.
  ''' </summary>
  Private Sub StepOut()
    _waitSource = _previousSource
    _stepOut = True
    Me.PRV_ButtonState_Step()
    PSP.Components.PlusHost.main._isExit = True
    If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
      SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
    End If
    ' The highlight is cleared and the view redrawn before the editor is disabled, so the old
    ' position does not stay painted while the script finishes.
    SyntaxEditorMain.Refresh()
    SyntaxEditorMain.Enabled = False

    _parent.RunCommand("exit")
  End Sub

  <DoNotObfuscate()> _
  Friend Sub DoNextBreak()

    If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
      SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
    End If
    ' Releasing the host lets the script continue. The button state changes to the stepping layout
    ' right after.
    _parent.ReleaseHost()
    Me.PRV_ButtonState_Step()
    SyntaxEditorMain.Enabled = False

  End Sub


  ''' <summary>
  ''' Reports the _isExecuting flag as it stands.
  ''' </summary>
  Friend Function isRunning() As Boolean
    Return _isExecuting
  End Function

  ''' <summary>
  ''' Saves what is to be run and launches it with cscript.exe. A whole, unmodified file runs from
  ''' its own path. An unnamed document, a selection, a caret-based range or a .snippet file runs
  ''' from the temporary file instead. Painting is suspended while the selection and file are
  ''' prepared and resumed on every exit path.
  ''' </summary>
  Public Overrides Sub Cmd_RunScript(ByVal options As run_options, Optional ByVal range As run_range = run_range.all)

    Dim ribbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl

    'nur ausführen, wenn pw-formular um ist (sonst wird beim laden ausgeführt!)
    If Not _formloaded Then Exit Sub

    Dim filename As String
    Dim modified As Boolean
    Dim quickrun As Boolean
    Dim tr As TextRange

    Dim nl, i As Integer
    Dim sWriter As TextWriter
    Dim starting, ending As Integer

    Dim myline As DocumentLine

    Dim argvalue As String
    Dim paintingSuspended As Boolean = False


    Try
      filename = SyntaxEditorMain.Document.Filename
      modified = SyntaxEditorMain.Document.Modified

      'Quickclick access (you can execute by result) -> check if file is modified
      'and save if neccessary
      quickrun = GlobalData.CheckQuickClick(SyntaxEditorMain)

      'save if file was not saved, is readonly .. then ask user to resolve access issue
#If DEBUG = False Then
      ' These checks are compiled only into release builds and apply only to whole-document runs
      ' of a named file. They stop the run before anything is written when the file could not be
      ' saved in place.
      If filename <> "" And Not (quickrun) AndAlso range = run_range.all Then
        Dim f As New FileInfo(filename)

        'Modify. assure that file is in realworld saved   and exists
        If f.Exists() Then
          'file exists
          '   so check if it is saev.able for modifixed file
          '   or if the read-only is checked
          If modified Then
            ' A modified file that exists but is read-only cannot be saved before running, so the
            ' run is refused.
            If f.IsReadOnly Then
              MessageBoxEx.Show("You are attempting to run:" + vbNewLine + _
                                       f.FullName + vbNewLine + vbNewLine + _
                                       "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." + vbNewLine + vbNewLine + _
                                       "File access problem detected. Save the file to another location before running it again.", _
                                      "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)

              Exit Sub
            End If
          End If
        Else
          'file does not exist

          Dim d As DirectoryInfo = New DirectoryInfo(f.Directory.ToString)
          'so check if you can save and create into the folder
          Select Case (TestPathPermission(d.FullName))

            ' For a file that does not exist yet, the decision depends on the rights to its
            ' folder. Full rights continue. A missing folder always stops the run. A read-only
            ' folder stops it only when there are changes to save.
            Case IO_Path_Right.fullrights
              'writing and reading rights ready to run the script.
              Exit Select
            Case IO_Path_Right.notexists
              MessageBoxEx.Show("You are attempting to run:" + vbNewLine + _
                                     f.FullName + vbNewLine + vbNewLine + _
                                     "Directory does not exist or is inaccessible. Save the file to another location before running it again.", _
                                    "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
              Exit Sub

            Case IO_Path_Right.readonly
              If modified Then
                MessageBoxEx.Show("You are attempting to run:" + vbNewLine + _
                                   f.FullName + vbNewLine + vbNewLine + _
                                   "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." + vbNewLine + vbNewLine + _
                                   "File access problem detected. Save the file to another location before running it again.", _
                                  "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit Sub

              End If
          End Select
        End If
      End If
#End If

      'the tooltip and tooltipprovider get into the way
      'when you hit an exception
      If ToolTip1.Active Then
        ToolTip1.Hide(SyntaxEditorMain)
      End If

      ' Cleared at the start of every run.
      _skipmodification = False

      'abort snippet mode (crash bug in save event below)
      If SyntaxEditorMain.IntelliPrompt.CodeSnippets.IsActive Then
        SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
        SyntaxEditorMain.SelectedView.Selection.Collapse()
      End If


      'Abort Memberlist
      If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
        SyntaxEditorMain.IntelliPrompt.MemberList.Abort()

      End If

      'Abort Parameterinfo
      If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
        SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
      End If

      If filename Is Nothing Then filename = ""
      If quickrun Then filename = ""

      ' Painting stays suspended while the selection is changed and the file written, so the
      ' temporary selection does not flicker on screen.
      SyntaxEditorMain.SuspendPainting()
      paintingSuspended = True

      If range = run_range.toPosition Then
        ' With the caret at offset 0 there is nothing before it to run, so the run ends after
        ' painting resumes.
        If SyntaxEditorMain.Caret.Offset = 0 Then
          SyntaxEditorMain.ResumePainting()
          Exit Sub
        End If
        ' The range from the start of the document to the caret is selected, so it takes the
        ' selection path below.
        tr = New TextRange(0, SyntaxEditorMain.Caret.Offset)
        SyntaxEditorMain.SelectedView.Selection.SelectRange(tr)
      ElseIf range = run_range.fromPosition Then
        ' The range from the caret to the end of the document is selected, so it also runs as a
        ' selection.
        tr = New TextRange(SyntaxEditorMain.Caret.Offset, SyntaxEditorMain.Document.Length)
        SyntaxEditorMain.SelectedView.Selection.SelectRange(tr)
      End If

      'create snippet file (is readonly!)
      If filename = "" Or SyntaxEditorMain.SelectedView.SelectedText <> "" Or filename.ToLower.EndsWith(".snippet") Then
        filename = _mytempname
        _isOldFileName = SyntaxEditorMain.Document.Filename
        _ismodifiedscript = SyntaxEditorMain.Document.Modified
        _iscopyscript = True

        SyntaxEditorMain.Document.Filename = filename
        modified = True
      End If

      If (modified) Then

        ' A selection is written by hand instead of saving the document, and the file's encoding
        ' is detected from the temporary path.
        If SyntaxEditorMain.SelectedView.SelectedText <> "" Then


          sWriter = New StreamWriter(filename, False, GlobalData.DetectEncoding(filename))

          'Selection: write empty lines over the code above
          For i = 0 To SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line - 1
            sWriter.WriteLine("' discarded")
          Next
          'write new code
          sWriter.Write(SyntaxEditorMain.SelectedView.SelectedText)
          sWriter.Close()

          'set color helper for marking executed / not executed lines
          starting = SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line
          ending = SyntaxEditorMain.SelectedView.Selection.EndDocumentPosition.Line

          ' The array has Lines.Count + 1 slots, so every line index from 0 to Count fits.
          ReDim _linecolors(SyntaxEditorMain.Document.Lines.Count)
          For Each myline In SyntaxEditorMain.Document.Lines

            ' Lines outside the selection get a grey background and a red margin mark, and lines
            ' inside get a green mark. Each line's previous mark colour is saved first.
            If myline.Index < starting Or myline.Index > ending Then
              myline.BackColor = Color.LightGray
              _linecolors(myline.Index) = myline.SelectionMarginMarkColor
              myline.SelectionMarginMarkColor = Color.Red
            Else
              _linecolors(myline.Index) = myline.SelectionMarginMarkColor
              myline.SelectionMarginMarkColor = Color.LightGreen
            End If
          Next
          SyntaxEditorMain.SelectedView.Selection.Collapse()
          _isSelectionRun = True

        Else

          _isSelectionRun = False
          ' Without a selection, the whole document is saved with CRLF line ends. It is marked
          ' unmodified only when this is the real file and not a temporary copy.
          SyntaxEditorMain.Document.SaveFile(filename, Encoding, LineTerminator.CarriageReturnNewline)
          If Not (_iscopyscript) Then
            SyntaxEditorMain.Document.Modified = False
            modified = False
          End If
        End If
      End If

      SyntaxEditorMain.SelectedView.Selection.Collapse()
      SyntaxEditorMain.ResumePainting()
      paintingSuspended = False

      PSP.Components.PlusHost.main.debugShouldExit = False

      Me.ShowRunControls()

      argvalue = _txtArgument
      ' A space is added before a non-empty argument so it is separated from the quoted path. An
      ' empty argument adds nothing.
      If (_txtArgument <> "") Then
        argvalue = " " + _txtArgument
      End If


      ' Switching the ribbon tab has its own handler, so a failure there is only logged and the
      ' script still starts.
      Try
        ribbon.SelectedRibbonTabItem = CType(Execution, RibbonPanel).RibbonTabItem
      Catch ex As Exception
        CLog.WriteLog("Error :" + ex.Message + _
                     vbCrLf + ex.Source + _
                     vbCrLf + ex.StackTrace)
      End Try

      ' The path is wrapped in single quotes with any inner single quote doubled. For example,
      ' C:\it's.vbs is passed as 'C:\it''s.vbs'.
      _parent.RunCommand("cscript.exe '" + Replace(filename, "'", "''") + "'" + argvalue)

    Catch ex As Exception
      CLog.WriteLog("Error :" + ex.Message + _
                   vbCrLf + ex.Source + _
                   vbCrLf + ex.StackTrace)
      ' Painting is resumed only if this method suspended it and has not resumed it yet.
      If paintingSuspended Then
        SyntaxEditorMain.ResumePainting()
      End If
      MessageBoxEx.Show(ex.Message, "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Try

  End Sub

  Private Sub FindScriptVars()
  End Sub

  Private Sub ShowRunControls()
    _parent.Master().ct.UpdateColorTable()
  End Sub

  Private Sub FindNextBreakpoint()

    ' With no "Breakpoint" layer, no breakpoint has ever been set in this document.
    Dim bpLayer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint")
    If bpLayer Is Nothing Then

      MessageBoxEx.Show("No Breakpoints found", "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Exit Sub
    End If

    ' The search runs forward from the current view position within the breakpoint layer.
    Dim spanIndicator As SpanIndicator = SyntaxEditorMain.SelectedView.FindNextSpanIndicator(bpLayer, "Breakpoint")
    If Not (spanIndicator Is Nothing) Then

      ' Ensure that the line for the previous spanindicator is visible
      SyntaxEditorMain.SelectedView.EnsureVisible(spanIndicator.TextRange.StartOffset, True)
      ' Put the caret on the span indicator (will active the line (text) margin for indicators)
      SyntaxEditorMain.Caret.Offset = spanIndicator.TextRange.StartOffset
    Else

      MessageBoxEx.Show("No Breakpoints found", "Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End If
  End Sub

  <DoNotObfuscate()> _
  Private Sub ToggleBreakpoint()

    ' Toggles the breakpoint on the caret's line. An existing one is removed. A new one is added
    ' only on a non-empty line and spans the whole line's text, from its start offset to its end
    ' offset.
    If SyntaxEditorMain.SelectedView.CurrentDocumentLine.SpanIndicators.Contains("Breakpoint") Then

      SyntaxEditorMain.SelectedView.CurrentDocumentLine.SpanIndicators.Clear("Breakpoint")

    Else

      Dim linelength As Integer = SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Length
      If (linelength > 0) Then

        Dim currentdoc As DocumentLine


        Dim linenumber As Integer = SyntaxEditorMain.Caret.DocumentPosition.Line


        currentdoc = SyntaxEditorMain.Document.Lines(linenumber)


        ' The indicator covers the full line, so FindNextBreakpoint lands on the line's first
        ' character.
        AddSpanIndicator("Breakpoint", 200, New CustomBreakpointSpanIndicator(), New ActiproSoftware.SyntaxEditor.TextRange(currentdoc.StartOffset, currentdoc.EndOffset))
        currentdoc = Nothing

      End If

    End If

  End Sub

  ''' <summary>
  ''' Same toggle for a given line index. -1 and indexes past the last line are ignored, so a
  ''' 10-line document accepts 0 to 9.
  ''' </summary>
  Private Sub ToggleBreakpoint(ByVal line As Integer)

    If line = -1 Then Exit Sub
    If line > SyntaxEditorMain.Document.Lines.Count - 1 Then Exit Sub

    If SyntaxEditorMain.Document.Lines(line).SpanIndicators.Contains("Breakpoint") Then

      SyntaxEditorMain.Document.Lines(line).SpanIndicators.Clear("Breakpoint")

    Else

      Dim linelength As Integer = SyntaxEditorMain.Document.Lines(line).Text.Length
      If (linelength > 0) Then

        Dim currentdoc As DocumentLine

        currentdoc = SyntaxEditorMain.Document.Lines(line)


        AddSpanIndicator("Breakpoint", 200, New CustomBreakpointSpanIndicator(), New ActiproSoftware.SyntaxEditor.TextRange(currentdoc.StartOffset, currentdoc.EndOffset))
        currentdoc = Nothing

      End If

    End If


  End Sub

  <DoNotObfuscate()> _
  Private Sub ClearIndicators()

    ' Only the "Breakpoint" layer is cleared. The "Current statement" highlight and other layers
    ' stay.
    If SyntaxEditorMain.Document.SpanIndicatorLayers.Count > 0 Then
      If Not (SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint") Is Nothing) Then SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint").Clear()

    End If


  End Sub

  ''' <summary>
  ''' Returns the whole text of a file. A missing file and any read error both yield an empty
  ''' string, so callers cannot tell them apart from an empty file.
  ''' </summary>
  Private Function ReadTextFile(ByVal path As String) As String
    If Not (File.Exists(path)) Then Return ""

    Try
      Dim sReader As StreamReader
      sReader = New StreamReader(path)

      Dim s As String

      s = sReader.ReadToEnd()
      sReader.Close()
      Return s
    Catch ex As Exception
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' Opens help for the word at the caret. When the caret sits on whitespace it uses the token just
  ''' before it. With no word at all it falls back to the general "Code Editor" topic.
  ''' </summary>
  Public Overrides Sub InvokeHelp()

    Dim currenttoken As String
    Dim tokstream As ActiproSoftware.SyntaxEditor.TokenStream
    Dim datoken As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken

    currenttoken = SyntaxEditorMain.SelectedView.GetCurrentWordText()
    ' A single space as the current word means the caret is between words.
    If currenttoken = " " Then
      'not on a word so check next token

      Try
        datoken = SyntaxEditorMain.SelectedView.GetCurrentToken()
        tokstream = SyntaxEditorMain.Document.GetTokenStream(datoken)
        ' Reading once in reverse steps back to the token before the caret's token.
        datoken = tokstream.ReadReverse
        currenttoken = SyntaxEditorMain.Document.GetTokenText(datoken)

      Catch ex As Exception
        CLog.WriteLog("Error :" + ex.Message + _
                               vbCrLf + ex.Source + _
                               vbCrLf + ex.StackTrace)

      End Try
    End If
    If currenttoken = "" Then currenttoken = "Code Editor"

    _mainapp.ShowHelpForTopic(currenttoken)

  End Sub

  ''' <summary>
  ''' Wraps tooltip text by inserting a line break after the first space reached once more than 80
  ''' characters have passed since the last break. For example, a space at character 81 breaks the
  ''' line there. Text without spaces is never broken.
  ''' </summary>
  Private Function ShortenTip(ByVal text As String) As String

    Dim zeichen As Char
    Dim sb As New Text.StringBuilder
    Dim counter As Integer = 0
    For i As Integer = 0 To text.Length - 1

      zeichen = text.Substring(i, 1)
      sb.Append(zeichen)

      counter += 1

      If zeichen = " " And counter > 80 Then
        counter = 0
        sb.Append(vbNewLine)
      End If

    Next

    Return sb.ToString
  End Function


  ''' <summary>
  ''' Walks the token stream backwards from the token at the offset and returns the first token
  ''' whose ID matches, or Nothing. The walk ends when it reaches a token starting at offset 0 or
  ''' earlier, before that token's ID is checked.
  ''' </summary>
  Private Function FindTokenReverse(ByVal offset As Integer, ByVal token As Integer) As TokenBase

    Dim tokstream As ActiproSoftware.SyntaxEditor.TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.GetTextStream(offset).Token)
    Dim datoken As ActiproSoftware.SyntaxEditor.TokenBase = Nothing

    Do

      datoken = tokstream.ReadReverse

      If datoken.StartOffset <= 0 Then Exit Do

      If datoken.ID = token Then
        Return datoken
      End If
    Loop Until (1 = 0)

    Return Nothing

  End Function
  ''' <summary>
  ''' Reformats the whole document, then restores the caret and scroll position. The caret goes back
  ''' by its distance from the start of its token, and the view keeps that line's distance from the
  ''' top.
  ''' </summary>
  Public Overrides Sub FormatDocument()

    Try

      keytoken = SyntaxEditorMain.SelectedView.GetCurrentToken()
      ' The caret's distance into its token. For example, a caret 3 characters into a token gives
      ' at1 = 3.
      Dim at1 = SyntaxEditorMain.Caret.Offset - keytoken.StartOffset

      Dim index As Integer = SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index
      Dim fv As Integer = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex
      Dim first As Integer = index - fv

      SyntaxEditorMain.SuspendPainting()

      SyntaxEditorMain.Document.Language.FormatDocument(SyntaxEditorMain.Document)

      ' At the document-end token, the caret is anchored to the new document length instead.
      If keytoken.Key.ToLower = "documentendtoken" Then
        Try
          keytokenoffset = SyntaxEditorMain.Document.Length
        Catch ex As Exception
          CLog.WriteLog("Error :" + ex.Message + _
                                 vbCrLf + ex.Source + _
                                 vbCrLf + ex.StackTrace)

        End Try

      End If
      SyntaxEditorMain.Caret.Offset = keytokenoffset + at1
      index = SyntaxEditorMain.Document.Lines.IndexOf(keytokenoffset)

      first = index - first

      If first < 0 Then first = 0
      SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = first
      SyntaxEditorMain.ResumePainting()

    Catch ex As Exception
      CLog.WriteLog("Error :" + ex.Message + _
                         vbCrLf + ex.Source + _
                         vbCrLf + ex.StackTrace)

    End Try
  End Sub
  ''' <summary>
  ''' Comments out the selected lines with an apostrophe and a space, the VBScript comment prefix.
  ''' Failures are only logged.
  ''' </summary>
  Private Sub AddComments()
    Try
      SyntaxEditorMain.SelectedView.CommentLines("' ")

    Catch ex As Exception
      CLog.WriteLog("Error :" + ex.Message + _
                      vbCrLf + ex.Source + _
                      vbCrLf + ex.StackTrace)

    End Try
  End Sub
  ''' <summary>
  ''' Removes comments through RemoveCommentsNow. It uses the same caret and scroll restore as
  ''' FormatDocument, since the text before the caret changes length.
  ''' </summary>
  Private Sub RemoveComments()

    Try
      keytoken = SyntaxEditorMain.SelectedView.GetCurrentToken()
      Dim at1 = SyntaxEditorMain.Caret.Offset - keytoken.StartOffset

      Dim index As Integer = SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index
      Dim fv As Integer = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex
      Dim first As Integer = index - fv

      SyntaxEditorMain.SuspendPainting()


      RemoveCommentsNow()

      ' At the document-end token, the caret is anchored to the new document length, as in
      ' FormatDocument.
      If keytoken.Key.ToLower = "documentendtoken" Then
        Try
          keytokenoffset = SyntaxEditorMain.Document.Length
        Catch ex As Exception
          CLog.WriteLog("Error :" + ex.Message + _
                                 vbCrLf + ex.Source + _
                                 vbCrLf + ex.StackTrace)

        End Try

      End If
      SyntaxEditorMain.Caret.Offset = keytokenoffset + at1
      index = SyntaxEditorMain.Document.Lines.IndexOf(keytokenoffset)

      first = index - first

      If first < 0 Then first = 0
      SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = first
      SyntaxEditorMain.ResumePainting()

    Catch ex As Exception
      CLog.WriteLog("Error :" + ex.Message + _
                               vbCrLf + ex.Source + _
                               vbCrLf + ex.StackTrace)

    End Try
  End Sub

End Class
