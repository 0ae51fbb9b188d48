' Helpers for the tests of the PowerShell editor in the main window: a script opened as the
' program opens a file, and keys and mouse clicks handed to the editor control the way the
' keyboard and the mouse hand them in (its OnKeyDown, OnKeyPress, OnMouseDown ...).
Imports System.Linq
Imports System.Reflection

Partial Public Class AppFixture

    ''' <summary>Writes the script and opens it in the main window; returns its editor.</summary>
    Friend Function OpenScript(ByVal file As String, ByVal text As String) As PSEditorControl
        IO.File.WriteAllText(file, text)
        Ui(Sub() App.OpenFile(file))
        Return Ui(Function() App.GetEditorForPath(file))
    End Function

    ''' <summary>Closes the editors of the scripts in the folder, dropping unsaved changes.</summary>
    Friend Sub CloseScripts(ByVal folder As String)
        Ui(Sub()
               For Each d In App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList()
                   Dim ed = If(d.Control IsNot Nothing AndAlso d.Control.Controls.Count > 0, TryCast(d.Control.Controls(0), PSEditorControl), Nothing)
                   If ed IsNot Nothing AndAlso ed.SyntaxEditorMain.Document.Filename.StartsWith(folder) Then
                       ed.SyntaxEditorMain.Document.Modified = False
                       App.BarMainApp.CloseDockTab(d)
                   End If
               Next
           End Sub)
    End Sub

    ''' <summary>A key pressed in the editor (with Keys modifiers in the value).</summary>
    Friend Sub PressKey(ByVal ed As PSEditorControl, ByVal key As Keys)
        Ui(Sub() Raise(ed.SyntaxEditorMain, "OnKeyDown", New KeyEventArgs(key)))
    End Sub

    ''' <summary>A character typed into the editor.</summary>
    Friend Sub TypeChar(ByVal ed As PSEditorControl, ByVal c As Char)
        Ui(Sub() Raise(ed.SyntaxEditorMain, "OnKeyPress", New KeyPressEventArgs(c)))
    End Sub

    ''' <summary>A click of the mouse button at a point of the editor: down, up, click.</summary>
    Friend Sub ClickAt(ByVal ed As PSEditorControl, ByVal button As MouseButtons, ByVal pt As System.Drawing.Point)
        Dim e As New MouseEventArgs(button, 1, pt.X, pt.Y, 0)
        Ui(Sub()
               Raise(ed.SyntaxEditorMain, "OnMouseDown", e)
               Raise(ed.SyntaxEditorMain, "OnMouseUp", e)
               Raise(ed.SyntaxEditorMain, "OnMouseClick", e)
           End Sub)
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Waits until the condition holds; False when it never did.</summary>
    Friend Shared Function Within(ByVal seconds As Integer, ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > until Then Return False
            Threading.Thread.Sleep(200)
        End While
        Return True
    End Function

    ''' <summary>Waits until the program's window loop has ended (the program exited).</summary>
    Friend Function Ended(ByVal seconds As Integer) As Boolean
        Return _ui.Join(seconds * 1000)
    End Function

End Class
