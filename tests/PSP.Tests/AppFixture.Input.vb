Imports System.Reflection

' Keyboard and mouse on the running program's controls.
'   fixture.Press(control, key, char)  the key as the keyboard delivers it: only the control that
'                                      has the keyboard focus gets it (a key for a control without
'                                      the focus fails); it goes through the key preprocessing
'                                      (ProcessCmdKey of the control and its parents, dialog keys)
'                                      and, where none of that takes it, raises KeyDown, KeyPress
'                                      and KeyUp.
'   fixture.PointAt(control, area)     puts the mouse pointer on the middle of the area (client
'                                      coordinates of the control), as a user resting it there.
'   fixture.RestPointerOn(control, area)  the same, then waits until the resting pointer's own
'                                      hover has come (call it off the UI thread).
'   fixture.ClickPointer(control, area, 2, "shift")  clicks the real pointer (xdotool) that many
'                                      times on the middle of the area, the modifier key held.
Partial Public Class AppFixture

    Public Sub Press(ByVal target As Control, ByVal key As Keys, Optional ByVal ch As Char = Nothing)
        Ui(Sub()
               If Not target.Focused Then Throw New InvalidOperationException(target.Name & " does not have the keyboard focus")
               Dim raise = Sub(name As String, e As EventArgs) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
               Dim msg As Message = Message.Create(target.Handle, &H100, New IntPtr(CInt(key)), IntPtr.Zero)
               If Not target.PreProcessMessage(msg) Then
                   Dim down As New KeyEventArgs(key)
                   raise("OnKeyDown", down)
                   If ch <> Nothing AndAlso Not down.SuppressKeyPress Then raise("OnKeyPress", New KeyPressEventArgs(ch))
               End If
               raise("OnKeyUp", New KeyEventArgs(key))
           End Sub)
    End Sub

    Public Sub PointAt(ByVal target As Control, ByVal area As Drawing.Rectangle)
        Ui(Sub() Cursor.Position = target.PointToScreen(New Drawing.Point(area.Left + area.Width \ 2, area.Top + area.Height \ 2)))
    End Sub

    ''' <summary>
    ''' Rests the pointer on the area and waits out the hover time: the hover, and the crossing
    ''' and focus events of the move, land now, so they can't hide or show a tooltip later.
    ''' </summary>
    Public Sub RestPointerOn(ByVal target As Control, ByVal area As Drawing.Rectangle)
        PointAt(target, area)
        Threading.Thread.Sleep(SystemInformation.MouseHoverTime + 500)
    End Sub

    Public Sub ClickPointer(ByVal target As Control, ByVal area As Drawing.Rectangle, Optional ByVal clicks As Integer = 1, Optional ByVal modifier As String = Nothing)
        Dim p As Drawing.Point = Ui(Function() target.PointToScreen(New Drawing.Point(area.Left + area.Width \ 2, area.Top + area.Height \ 2)))
        Dim args As New List(Of String) From {"mousemove", "--sync", p.X.ToString(), p.Y.ToString()}
        If modifier IsNot Nothing Then args.AddRange({"keydown", modifier})
        args.AddRange({"click", "--repeat", clicks.ToString(), "1"})
        If modifier IsNot Nothing Then args.AddRange({"keyup", modifier})
        Xdotool(args.ToArray())
    End Sub
End Class
