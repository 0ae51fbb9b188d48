' Editors in the running main window, for the editor tests.
Imports System.Linq
Imports System.Threading

Partial Public Class AppFixture

    ''' <summary>
    ''' Opens the file as File > Open does and enters its tab as the user does (the console tab
    ''' and back: under Mono the editor's focus comes before its tab); returns its editor.
    ''' </summary>
    Public Function OpenEditor(Of T As UserControlEditorBase)(ByVal file As String) As T
        Return Enter(Of T)(Ui(Function()
                                  App.OpenFile(file)
                                  Return App.BarMainApp.SelectedDockContainerItem
                              End Function))
    End Function

    ''' <summary>A new document from the ribbon's New button, entered as OpenEditor does.</summary>
    Public Function NewEditor(Of T As UserControlEditorBase)(ByVal button As DevComponents.DotNetBar.ButtonItem) As T
        Click(button)
        Return Enter(Of T)(Ui(Function() App.BarMainApp.SelectedDockContainerItem))
    End Function

    Private Function Enter(Of T As UserControlEditorBase)(ByVal tab As DevComponents.DotNetBar.DockContainerItem) As T
        ' The editor loads (its language) once the window has shown it.
        Ui(Sub() Application.DoEvents())
        Return Ui(Function()
                      Dim bar = App.BarMainApp
                      bar.SelectedDockContainerItem = App.DockContainerItemConsole
                      bar.SelectedDockContainerItem = tab
                      Return CType(tab.Control.Controls(0), T)
                  End Function)
    End Function

    ''' <summary>Closes the editor's tab without the save prompt.</summary>
    Public Sub CloseEditor(ByVal ed As UserControlEditorBase)
        Ui(Sub()
               ed.SyntaxEditorMain.Document.Modified = False
               Dim tab = App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).FirstOrDefault(Function(d) d.Control IsNot Nothing AndAlso d.Control.Controls.Contains(ed))
               If tab IsNot Nothing Then App.BarMainApp.CloseDockTab(tab)
           End Sub)
    End Sub

    ''' <summary>
    ''' Runs act on the UI thread while every modal window it opens is handed to answer (on the
    ''' UI thread); returns the titles and texts of the windows answered.
    ''' </summary>
    Public Function Answering(ByVal act As Action, ByVal answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim busy As Integer = 0
        Using t As New Timer(Sub()
                                 If Interlocked.Exchange(busy, 1) = 1 Then Return
                                 Try
                                     Ui(Sub()
                                            For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                                seen.Add(f.Text & "|" & String.Join("|", AllControls(f).Select(Function(c) c.Text)))
                                                answer(f)
                                            Next
                                        End Sub)
                                 Catch ex As Exception
                                 End Try
                                 Interlocked.Exchange(busy, 0)
                             End Sub, Nothing, 300, 300)
            Ui(act)
        End Using
        Return seen
    End Function

    Public Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>
    ''' The key as the keyboard gives it to the focused control: first to the shortcuts of the
    ''' window (ProcessCmdKey), then, when none took it, to the control's KeyDown.
    ''' </summary>
    Public Sub SendKeyTo(ByVal target As Control, ByVal key As Keys)
        Ui(Sub()
               Dim m As Message = Message.Create(target.Handle, &H100, New IntPtr(CInt(key)), IntPtr.Zero)
               If target.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then
                   GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {New KeyEventArgs(key)})
               End If
           End Sub)
    End Sub

    ''' <summary>A click of the mouse button on the control at the point, as the control raises it.</summary>
    Public Sub MouseClickOn(ByVal target As Control, ByVal button As MouseButtons, ByVal at As Drawing.Point)
        Ui(Sub() GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {New MouseEventArgs(button, 1, at.X, at.Y, 0)}))
    End Sub

End Class
