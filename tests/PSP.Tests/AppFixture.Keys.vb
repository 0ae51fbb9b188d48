' Keys as a keyboard gives them: xdotool sends X key events to the main window on the tests'
' display (test.sh runs the tests under Xvfb), so they pass through the program's own key
' handling (input characters, mnemonics, shortcuts) to the control that has the focus.
'   fixture.FocusKeys(control)      gives the control the program's keyboard focus
'   fixture.TypeKeys("text")        types the text (keys such as Enter: PressKeys("Return"))
'   fixture.PressKeys("ctrl+s")     presses a combination: modifiers down, the key, modifiers up
'   fixture.TypeLineKeys("1+1")     focuses the console, types the line and Enter, waits for the
'                                   next prompt and returns all the console shows
' They return once the window has handled the keys.
Imports System.Diagnostics
Imports System.Linq
Imports System.Threading

Partial Public Class AppFixture

    ''' <summary>
    ''' Mono keeps one focus window for the process; a form that another test showed and closed
    ''' can leave it on a window that is gone, while the control still counts as focused (so
    ''' Focus does nothing). This sets Mono's focus window itself.
    ''' </summary>
    Public Sub FocusKeys(ByVal control As Control)
        Ui(Sub() GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("SetFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {control.Handle}))
    End Sub

    Public Sub TypeKeys(ByVal text As String)
        Xdotool("type", "--delay", "30", "--", text)
    End Sub

    Public Sub PressKeys(ByVal combination As String)
        Dim keys As String() = combination.Split("+"c)
        Dim args As New List(Of String)
        For i As Integer = 0 To keys.Length - 2
            args.AddRange({"keydown", keys(i)})
        Next
        args.AddRange({"key", keys(keys.Length - 1)})
        For i As Integer = keys.Length - 2 To 0 Step -1
            args.AddRange({"keyup", keys(i)})
        Next
        Xdotool(args.ToArray())
    End Sub

    Public Function TypeLineKeys(ByVal line As String) As String
        Dim n As Integer = _prompts
        FocusKeys(App.ct.p1)
        If line <> "" Then TypeKeys(line)
        PressKeys("Return")
        WaitFor(Function() _prompts > n, "the prompt after " & line, 60)
        Return ConsoleText
    End Function

    ''' <summary>
    ''' Runs xdotool with the arguments after giving the main window the X input focus, with the
    ''' pointer in the screen's corner, off the window: X then hands the keys to the main window
    ''' itself, not to a child window under the pointer (whose handle may have been made on
    ''' another thread, whose queue nobody reads); the program passes them to its focused control.
    ''' Then lets the window handle the events.
    ''' </summary>
    Private Sub Xdotool(ByVal ParamArray args As String())
        ' A menu another test showed and closed keeps Mono's keyboard capture (Close does not give
        ' it back), and the capture takes every key: a hidden one lets go here.
        Ui(Sub()
               Dim capture = TryCast(GetType(Application).GetProperty("KeyboardCapture", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ToolStrip)
               If capture IsNot Nothing AndAlso Not capture.Visible Then GetType(ToolStripManager).GetMethod("SetActiveToolStrip", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Nothing, False})
           End Sub)
        Dim window As String = Ui(Function() App.Handle.ToString())
        Dim quoted As String = String.Join(" ", args.Select(Function(a) "'" & a.Replace("'", "'\''") & "'"))
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", "mousemove --sync 0 0 windowfocus --sync " & window & " " & quoted) With {.UseShellExecute = False})
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("xdotool failed: " & quoted)
        End Using
        Thread.Sleep(300)
        Ui(Sub() Application.DoEvents())
    End Sub
End Class
