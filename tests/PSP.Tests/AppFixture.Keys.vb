' Keys as a keyboard gives them: xdotool sends X key events to the main window on the tests'
' display (test.sh runs the tests under Xvfb), so they pass through the program's own key
' handling (input characters, mnemonics, shortcuts) to the control that has the focus.
'   fixture.TypeKeys("text")        types the text (keys such as Enter: PressKeys("Return"))
'   fixture.PressKeys("ctrl+s")     presses a combination: modifiers down, the key, modifiers up
'   fixture.TypeLineKeys("1+1")     focuses the console, types the line and Enter, waits for the
'                                   next prompt and returns all the console shows
' They return once the window has handled the keys.
Imports System.Diagnostics
Imports System.Linq
Imports System.Threading

Partial Public Class AppFixture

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
        Ui(Sub() App.ct.SetFocus(App.Handle))
        If line <> "" Then TypeKeys(line)
        PressKeys("Return")
        WaitFor(Function() _prompts > n, "the prompt after " & line, 60)
        Return ConsoleText
    End Function

    ''' <summary>
    ''' Runs xdotool with the arguments after putting the pointer on the main window's bottom right
    ''' corner: with no window manager the keys go to the window under the pointer, and the
    ''' program hands them to its focused control. Then lets the window handle the events.
    ''' </summary>
    Private Sub Xdotool(ByVal ParamArray args As String())
        Dim corner As String = Ui(Function() App.Handle.ToString() & " " & (App.ClientSize.Width - 3) & " " & (App.ClientSize.Height - 3))
        Dim quoted As String = String.Join(" ", args.Select(Function(a) "'" & a.Replace("'", "'\''") & "'"))
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", "mousemove --sync --window " & corner & " " & quoted) With {.UseShellExecute = False})
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("xdotool failed: " & quoted)
        End Using
        Thread.Sleep(300)
        Ui(Sub() Application.DoEvents())
    End Sub
End Class
