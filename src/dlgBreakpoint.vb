' A modal form collects the fields of a line, command or variable breakpoint, checks them against
' the chosen kind, and copies them into the caller's BreakpointResultItem. AddBreakpoint shows the
' form and blocks until it closes. The three ButtonItem handlers set _type and choose which inputs
' are enabled. OK_Button_Click runs only the checks for _type and sets the result to OK once they
' all pass. _type is reset to the line kind on every Load.
Imports System.Management.Automation

Public Class dlgBreakpoint
    ''' <summary>
    ''' Holds the kind picked by the toolbar buttons; it selects which checks OK_Button_Click runs
    ''' and is copied into bp.Type.
    ''' </summary>
    Private _type As UserControlBreakpoint.BPType
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' ByRef lets the caller's variable become Nothing on cancel, so callers must test for Nothing.
    ''' On OK every field is copied whatever the kind, so disabled boxes still pass their trimmed
    ''' text, often blank, and Line may be a comma list such as "3,10".
    ''' </summary>
    Public Sub AddBreakpoint(ByRef bp As BreakpointResultItem)
        ' ShowDialog returns only when DialogResult becomes something other than None: a passing
        ' OK, Button2, or closing the window.
        Me.ShowDialog()
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            bp.Type = _type
            bp.Script = TextBoxXScript.Text.Trim
            bp.Line = TextBoxXLine.Text.Trim
            bp.Column = TextBoxXColumn.Text.Trim
            bp.command = TextBoxXCommand.Text.Trim
            bp.Variable = TextBoxXVariable.Text.Trim
            bp.action = TextBoxXAction.Text.Trim
            ' Reads the item at SelectedIndex, which Load and the kind buttons always set, so the
            ' index is never -1 here.
            bp.AccessMode = ComboBoxExAccessMode.Items(ComboBoxExAccessMode.SelectedIndex).ToString()
        Else
            bp = Nothing
        End If
    End Sub

    Private Sub DisplayValidationMessage(ByVal msg As String)
        DevComponents.DotNetBar.MessageBoxEx.Show _
         (msg, "Breakpoint Invalid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' The result stays None, so the click does not close the dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
    End Sub

    ''' <summary>
    ''' Runs on each show, so a reused dialog starts again as a line breakpoint with the first
    ''' access-mode item.
    ''' </summary>
    Private Sub dlgBreakpoint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _type = UserControlBreakpoint.BPType.LineBreakPoint
        ComboBoxExAccessMode.SelectedIndex = 0
    End Sub

    Private Sub dlgBreakpoint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
        End If
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Each branch stops at its first failed check, so one click shows at most one message.
        Select Case _type
            Case UserControlBreakpoint.BPType.LineBreakPoint
                If Not TextBoxXScript.Text.Trim.Length > 0 Then
                    DisplayValidationMessage("Script(s) can not be blank.")
                    Exit Sub
                ElseIf Not TextBoxXLine.Text.Trim.Length > 0 Then
                    DisplayValidationMessage("Line(s) can not be blank.")
                    Exit Sub
                Else
                    ' now validate the line.
                    Dim lines() As String = TextBoxXLine.Text.Trim.Split(New Char() {","c})
                    Dim i As Integer
                    For Each line As String In lines
                        Dim result As Boolean
                        Try
                            ' Convert.ToInt32 is what rejects bad entries, by throwing on text
                            ' such as "x" or "2.5" or on values beyond Integer range.
                            result = Integer.TryParse(CStr(Convert.ToInt32(line)), i)
                        Catch ex As Exception
                            DisplayValidationMessage("Numbers must contain one or more Integers.")
                            Exit Sub
                        End Try
                    Next
                    ' Column is optional and is checked only when filled in; TryParse still
                    ' rejects values too large for Integer, such as "99999999999".
                    If TextBoxXColumn.Text.Trim.Length > 0 AndAlso Not Integer.TryParse(TextBoxXColumn.Text.Trim, i) Then
                        DisplayValidationMessage("Column must be a number.")
                        Exit Sub
                    End If
                    If TextBoxXAction.Text.Trim.Length > 0 Then
                        ' need to verify this is a valid scriptblock.
                        Try
                            ' ScriptBlock.Create parses the PowerShell text and throws on a syntax
                            ' error; only the parse matters, and the block is discarded.
                            Dim sb As ScriptBlock = ScriptBlock.Create(TextBoxXAction.Text.Trim)
                        Catch ex As Exception
                            DisplayValidationMessage("Action must be a valid scriptblock.")
                            Exit Sub
                        End Try

                    End If
                End If

            Case UserControlBreakpoint.BPType.CommandBreakPoint
                If Not TextBoxXCommand.Text.Trim.Length > 0 Then
                    DisplayValidationMessage("Command(s) can not be blank.")
                    Exit Sub
                End If
                If TextBoxXAction.Text.Trim.Length > 0 Then
                    ' need to verify this is a valid scriptblock.
                    Try
                        ' Same parse-only check of the optional action as for line breakpoints.
                        Dim sb As ScriptBlock = ScriptBlock.Create(TextBoxXAction.Text.Trim)
                    Catch ex As Exception
                        DisplayValidationMessage("Action must be a valid scriptblock.")
                        Exit Sub
                    End Try
                End If
            Case UserControlBreakpoint.BPType.VariableBreakPoint
                If Not TextBoxXVariable.Text.Trim.Length > 0 Then
                    DisplayValidationMessage("Variables(s) can not be blank.")
                    Exit Sub
                ElseIf ComboBoxExAccessMode.Items(ComboBoxExAccessMode.SelectedIndex).ToString = "" Then
                    DisplayValidationMessage("Access mode can not be blank.")
                    Exit Sub
                End If
                If TextBoxXAction.Text.Trim.Length > 0 Then
                    ' need to verify this is a valid scriptblock.
                    Try
                        ' Same parse-only check of the optional action.
                        Dim sb As ScriptBlock = ScriptBlock.Create(TextBoxXAction.Text.Trim)
                    Catch ex As Exception
                        DisplayValidationMessage("Action must be a valid scriptblock.")
                        Exit Sub
                    End Try
                End If
        End Select

        ' Reached only when no branch exited early; this closes the dialog and lets AddBreakpoint
        ' copy the fields.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub TextBoxXLine_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXLine.KeyPress
    End Sub
    Private Sub TextBoxXColumn_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXColumn.KeyPress
        ' Digits and control keys such as Backspace get through; every other key is swallowed by
        ' setting Handled.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel makes AddBreakpoint set the caller's item to Nothing.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The three kind buttons act as one group: each clears the other two checks before enabling
    ''' its own inputs.
    ''' </summary>
    Private Sub ButtonItemLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemLine.Click
        ButtonItemCommand.Checked = False
        ButtonItemVariable.Checked = False
        _type = UserControlBreakpoint.BPType.LineBreakPoint
        TextBoxXLine.Enabled = True
        TextBoxXColumn.Enabled = True
        TextBoxXCommand.Enabled = False
        TextBoxXVariable.Enabled = False
        ' Resets the access mode to the first item and locks it, since only variable breakpoints
        ' use it.
        ComboBoxExAccessMode.SelectedIndex = 0
        ComboBoxExAccessMode.Enabled = False
    End Sub

    Private Sub ButtonItemCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCommand.Click
        ButtonItemLine.Checked = False
        ButtonItemVariable.Checked = False
        _type = UserControlBreakpoint.BPType.CommandBreakPoint
        TextBoxXLine.Enabled = False
        TextBoxXColumn.Enabled = False
        TextBoxXCommand.Enabled = True
        TextBoxXVariable.Enabled = False
        ComboBoxExAccessMode.SelectedIndex = 0
        ComboBoxExAccessMode.Enabled = False
    End Sub

    Private Sub ButtonItemVariable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemVariable.Click
        ButtonItemLine.Checked = False
        ButtonItemCommand.Checked = False
        _type = UserControlBreakpoint.BPType.VariableBreakPoint
        TextBoxXLine.Enabled = False
        TextBoxXColumn.Enabled = False
        TextBoxXCommand.Enabled = False
        TextBoxXVariable.Enabled = True
        ComboBoxExAccessMode.Enabled = True
        ' The variable kind defaults to the second access-mode item, while the other kinds reset
        ' to the first.
        ComboBoxExAccessMode.SelectedIndex = 1
    End Sub
End Class
