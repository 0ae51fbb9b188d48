' Fixture helpers for what the console shows while a line is typed or runs: the completion list,
' and message boxes a running line asks with.
Imports System.Linq
Imports System.Threading

Partial Public Class AppFixture

    ''' <summary>
    ''' Types text into the console as the keyboard does, without Enter, and waits until the
    ''' completion list it opens is shown; returns that list.
    ''' </summary>
    Friend Function TypeForCompletionList(ByVal text As String) As contextmenuContainer
        NativeAPI.Native.SendText(text)
        Dim list As contextmenuContainer = Nothing
        WaitFor(Function()
                    list = Ui(Function() Application.OpenForms.OfType(Of contextmenuContainer).FirstOrDefault(Function(f) f.Visible))
                    Return list IsNot Nothing
                End Function, "the completion list after " & text, 30)
        Return list
    End Function

    ''' <summary>
    ''' Types line and Enter into the console; when the running line shows a message box titled
    ''' caption, answers it with answer; waits for the next prompt and returns what followed the
    ''' line, as TypeLine does.
    ''' </summary>
    Public Function TypeLineAnswering(ByVal line As String, ByVal caption As String, ByVal answer As DialogResult, Optional ByVal seconds As Integer = 60) As String
        Dim n As Integer = _prompts
        Dim row As Integer = App.ct.CursorPosition.Y
        NativeAPI.Native.SendText(line & vbCr)
        Dim box As Form = Nothing
        WaitFor(Function()
                    box = Application.OpenForms.Cast(Of Form).ToArray.FirstOrDefault(Function(f) f.Visible AndAlso f.Text = caption)
                    Return box IsNot Nothing
                End Function, "the message box " & caption, seconds)
        box.BeginInvoke(New MethodInvoker(Sub() box.DialogResult = answer))
        WaitFor(Function() _prompts > n, "the prompt after " & line, seconds)
        Return RowsAfter(row, line)
    End Function

End Class
