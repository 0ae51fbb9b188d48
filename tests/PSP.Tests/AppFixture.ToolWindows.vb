Imports System.Linq

' The running program's tool windows (Library, Snippets, System Explorer, Remoting ...).
'   Dim restore = fixture.ShowToolWindow(App.QuickClickLibrary)   shows the tool window holding the
'                                      control, as its View button does; restore() shows the one
'                                      shown before again (and hides this one if it was hidden).
'   fixture.TreeTooltipShown           whether a tree's node tooltip (the program's treeTooltip) shows
Partial Public Class AppFixture

    Public Function ShowToolWindow(ByVal content As Control) As Action
        Return Ui(Function()
                      Dim item = CType(content.Parent, DevComponents.DotNetBar.PanelDockContainer).DockContainerItem
                      Dim bar = CType(content.Parent.Parent, DevComponents.DotNetBar.Bar)
                      Dim before = bar.SelectedDockContainerItem
                      Dim wasShown As Boolean = item.Visible
                      App.ToggleBar(content, True)
                      Return New Action(Sub() Ui(Sub()
                                                     If Not wasShown Then App.ToggleBar(content, False)
                                                     bar.SelectedDockContainerItem = before
                                                 End Sub))
                  End Function)
    End Function

    Public ReadOnly Property TreeTooltipShown() As Boolean
        Get
            Return Ui(Function() Application.OpenForms.OfType(Of treeTooltip).Any(Function(f) f.Visible))
        End Get
    End Property
End Class
