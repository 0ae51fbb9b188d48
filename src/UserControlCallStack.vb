' Shows a PowerShell call stack as a clickable list and jumps to the matching script line in an
' open editor tab. RefreshInfo takes the call-stack objects, possibly from another thread, and
' builds one list item per frame that has a script name, storing a CallStackResultItem in each
' item's Tag. Double-click or Enter reads that Tag, finds the docked editor whose document
' filename matches, moves the caret to the frame's line and highlights it on the "Find result"
' layer. Clear empties the list and removes that highlight layer from every open editor.
' BreakpointResultItem is a separate property holder for breakpoint details.
Imports ActiproSoftware.SyntaxEditor
Imports System.Windows.Forms
Imports System.Management.Automation
Imports DevComponents.DotNetBar
Imports Microsoft.PowerShell.Commands
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class UserControlCallStack

    ''' <summary>
    ''' Set only by SetVarList; the other methods shown here never read it.
    ''' </summary>
    Private _result As Collection(Of PSObject)
    ''' <summary>
    ''' Lock object that serializes list rebuilds in RefreshInfo.
    ''' </summary>
    Private _locker As New Object
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Empties the list and clears every editor's "Find result" layer, so no highlight from an
    ''' earlier jump is left behind.
    ''' </summary>
    Public Sub Clear()
        Dim window As DockContainerItem
        Dim usereditorbase As UserControlEditorBase = Nothing
        lstCallStackResults.Items.Clear()
        ' Only docked windows whose first child control is an editor are touched; any other window
        ' is skipped.
        For Each window In _mainapp.BarMainApp.Items
            If window.Control.Controls.Count > 0 Then
                If TypeOf window.Control.Controls.Item(0) Is UserControlEditorBase Then
                    usereditorbase = window.Control.Controls.Item(0)
                    If usereditorbase.SyntaxEditorMain.Document.SpanIndicatorLayers("Find result") IsNot Nothing Then
                        usereditorbase.SyntaxEditorMain.Document.SpanIndicatorLayers("Find result").Clear()
                    End If

                End If
            End If
        Next
    End Sub
    Public Sub SetVarList(ByVal result As Collection(Of PSObject))
        _result = result
    End Sub
    Delegate Sub _RefreshInfo(ByVal callstack As Collection(Of PSObject))
    ''' <summary>
    ''' Safe to call from the pipeline or debugger thread: off the UI thread it marshals itself
    ''' through Invoke, so the list is only changed on the thread that owns it.
    ''' </summary>
    Public Sub RefreshInfo(ByVal callstack As Collection(Of PSObject))
        If InvokeRequired Then 'running in different thread so invoke the delegate function
            Invoke(New _RefreshInfo(AddressOf RefreshInfo), callstack)
        Else 'running on the same thread
            ' Any exception while building the list is logged and swallowed, so a bad frame leaves
            ' the list partly filled rather than crashing the caller.
            SyncLock (_locker)
                Try
                    Dim EndLine As Integer
                    Dim scriptname As String = ""
                    Dim invocationname As String = ""
                    Dim tmp As String = ""
                    With lstCallStackResults
                        .Items.Clear()
                        ' Layout is suspended during the adds and resumed at the end to avoid a
                        ' relayout per item.
                        .SuspendLayout()
                        For Each el As PSObject In callstack
                            Dim elx As CallStackFrame = el.BaseObject
                            ' If the base object does not convert to a frame, the command it
                            ' resolves to is tried instead; a failure there is logged and the loop
                            ' goes on with that frame.
                            If elx Is Nothing Then
                                Try
                                    elx = el.BaseObject.ResolvedCommand
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            End If

                            scriptname = elx.ScriptName
                            EndLine = elx.ScriptLineNumber
                            invocationname = elx.InvocationInfo.InvocationName
                            ' Frames without a script name, such as interactive prompt frames, get
                            ' no list entry, so list indexes need not match stack positions.
                            If scriptname <> "" Then
                                tmp = scriptname
                                If invocationname <> "" Then
                                    tmp = tmp & " -> " & invocationname
                                End If
                                tmp = tmp & " Line " & EndLine.ToString
                                Dim lvi As New ListViewItem(New String() {tmp})
                                Dim rresult As New CallStackResultItem

                                rresult.scriptname = scriptname
                                rresult.Line = EndLine
                                rresult.invocationname = invocationname


                                ' PositionFindInDocument reads this Tag back to learn which file
                                ' and line to open.
                                lvi.Tag = rresult
                                .Items.Add(lvi)
                            End If
                        Next
                        ' Keeps the single column just narrower than the control; the Resize
                        ' handler applies the same rule.
                        .Columns(0).Width = .Width - 4

                        .Refresh()
                        .ResumeLayout()
                    End With
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            End SyncLock
        End If
    End Sub


    ''' <summary>
    ''' Double-click and Enter both lead to PositionFindInDocument.
    ''' </summary>
    Private Sub lstCallStackResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCallStackResults.DoubleClick
        Me.PositionFindInDocument()
    End Sub

    Private Sub lstCallStackResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCallStackResults.SelectedIndexChanged
        Try
            With lstCallStackResults
                Dim i As Integer
                For Each lvi As ListViewItem In .SelectedItems
                    i = lvi.Index
                Next

            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only jumps to scripts already open in an editor tab; a frame whose file is not open changes
    ''' nothing.
    ''' </summary>
    Private Sub PositionFindInDocument()
        'when user selected item from the list, need to position it to item in result list
        'then find all item that was marked
        Dim rObject As New CallStackResultItem
        Dim AlreadyOpen As Boolean = False
        Dim window As DockContainerItem
        Dim filename As String


        Dim len As Integer
        Dim usereditorbase As UserControlEditorBase = Nothing

        Try
            ' With no selected item this index throws, and the catch below just logs it.
            rObject = lstCallStackResults.SelectedItems(0).Tag
            If rObject IsNot Nothing Then

                filename = rObject.scriptname

                ' Scans the docked windows for an editor whose document filename equals the
                ' frame's script name exactly; the first match is selected and the scan stops.
                For Each window In _mainapp.BarMainApp.Items

                    If window.Control.Controls.Count > 0 Then
                        If TypeOf window.Control.Controls.Item(0) Is UserControlEditorBase Then
                            usereditorbase = window.Control.Controls.Item(0)
                        Else
                            Continue For
                        End If

                        ' The comparison is a plain string equality, so the same file written with
                        ' a different path form or letter case does not match.
                        If usereditorbase.SyntaxEditorMain.Document.Filename = filename Then
                            window.Selected = True
                            AlreadyOpen = True
                            Exit For
                        End If
                    End If

                Next
                If AlreadyOpen Then
                    _mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.GoToLine(rObject.Line - 1)
                    _mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.ScrollToCaret()
                    _mainapp._ActiveEditor.SyntaxEditorMain.Select()

                    ' Removes the previous highlight so only the current frame's line is marked.
                    If usereditorbase.SyntaxEditorMain.Document.SpanIndicatorLayers("Find result") IsNot Nothing Then
                        usereditorbase.SyntaxEditorMain.Document.SpanIndicatorLayers("Find result").Clear()
                    End If
                    ' Blank lines get no highlight, because a span of zero length would mark
                    ' nothing.
                    len = usereditorbase.SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Length
                    If len > 0 Then
                        dim caretPosition as DocumentPosition = usereditorbase.SyntaxEditorMain.Caret.DocumentPosition
                        dim line as Integer= caretPosition.Line
                        Dim dline as DocumentLine = usereditorbase.SyntaxEditorMain.Document.Lines(line)
                        ' Marks the whole caret line, from its start offset to its end offset, on
                        ' the "Find result" layer, the same layer that Clear and the step above
                        ' empty.
                        usereditorbase.AddSpanIndicator("Find result", 600, new CustomSpanIndicatorBusy,  New ActiproSoftware.SyntaxEditor.TextRange(dline.StartOffset, dline.EndOffset))
                        dline = Nothing
                    End If

                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub lstCallStackResults_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCallStackResults.Resize
        lstCallStackResults.Columns(0).Width = lstCallStackResults.Width - 4
    End Sub

    Private Sub lstCallStackResults_KeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles lstCallStackResults.KeyPress
        ' Enter opens the frame only when exactly one item is selected.
        If e.KeyChar = ChrW(Keys.Return) And lstCallStackResults.SelectedItems.Count = 1 Then
            Me.PositionFindInDocument()
        End If
    End Sub
End Class

''' <summary>
''' Holds one call-stack frame's script name, 1-based line and invocation name for a list item's
''' Tag; Arguments and Command are plain storage.
''' </summary>
Public Class CallStackResultItem
    Private _scriptName As String
    Private _Line As Integer
    Private _InvocationName As String
    Private _Arguments As String
    Private _Command As String
    Public Property ScriptName() As String
        Get
            Return _scriptName
        End Get
        Set(ByVal value As String)
            _scriptname = value
        End Set
    End Property
    Public Property Line() As Integer
        Get
            Return Me._Line
        End Get
        Set(ByVal value As Integer)
            Me._Line = value
        End Set
    End Property
    Public Property Arguments() As String
        Get
            Return Me._Arguments
        End Get
        Set(ByVal value As String)
            Me._Arguments = value
        End Set
    End Property
    Public Property Command() As String
        Get
            Return Me._Command
        End Get
        Set(ByVal value As String)
            Me._Command = value
        End Set
    End Property
    Public Property InvocationName() As String
        Get
            Return Me._InvocationName
        End Get
        Set(ByVal value As String)
            Me._InvocationName = value
        End Set
    End Property
End Class
''' <summary>
''' Property bag for one breakpoint's details. The string fields start empty, and Enabled, HitCount
''' and Id start at False and 0.
''' </summary>
Public Class BreakpointResultItem
    Private _accessmode As String = ""
    Private _action As String = ""
    Private _command As String = ""
    Private _enabled As Boolean = False
    Private _hitcount As Integer = 0
    Private _id As Integer = 0
    ''' <summary>
    ''' Line and Column are held as text rather than numbers, so an unset value is an empty string,
    ''' not zero.
    ''' </summary>
    Private _line As String = ""
    Private _column As String = ""
    Private _script As String = ""
    Private _variable As String = ""
    Private _type As String
    Public Property AccessMode() As String
        Get
            Return Me._accessmode
        End Get
        Set(ByVal value As String)
            Me._accessmode = value
        End Set
    End Property
    Public Property action() As String
        Get
            Return Me._action
        End Get
        Set(ByVal value As String)
            Me._action = value
        End Set
    End Property
    Public Property command() As String
        Get
            Return Me._command
        End Get
        Set(ByVal value As String)
            Me._command = value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return Me._enabled
        End Get
        Set(ByVal value As Boolean)
            Me._enabled = value
        End Set
    End Property
    Public Property HitCount() As Integer
        Get
            Return Me._hitcount
        End Get
        Set(ByVal value As Integer)
            Me._hitcount = value
        End Set
    End Property
    Public Property Id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            Me._id = value
        End Set
    End Property
    Public Property Line() As String
        Get
            Return Me._line
        End Get
        Set(ByVal value As String)
            Me._line = value
        End Set
    End Property
    Public Property Column() As String
        Get
            Return Me._column
        End Get
        Set(ByVal value As String)
            Me._column = value
        End Set
    End Property
    Public Property Script() As String
        Get
            Return Me._script
        End Get
        Set(ByVal value As String)
            Me._script = value
        End Set
    End Property
    Public Property Variable() As String
        Get
            Return Me._variable
        End Get
        Set(ByVal value As String)
            Me._variable = value
        End Set
    End Property
    Public Property Type As UserControlBreakpoint.BPType
        Get
            Return Me._type
        End Get
        Set(ByVal value As UserControlBreakpoint.BPType)
            Me._type = value
        End Set
    End Property
End Class
