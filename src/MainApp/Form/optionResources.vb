' Turns clicks on five buttons into public events of matching names, forwarding each button's
' sender and event arguments unchanged so the hosting form decides what every click does.
Namespace MainApp.Form
Public Class optionResources

    ''' <summary>
    ''' Each event is raised only by its matching button handler below; with no subscriber,
    ''' RaiseEvent does nothing and the click has no effect.
    ''' </summary>
    Public Event CheckUpdatesClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SupportClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AboutMelretroClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PScomClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AboutClick(ByVal sender As Object, ByVal e As EventArgs)

    '----------------------------------------------------------------------
    Private Sub buttonCheckUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCheckUpdates.Click
        ' The sender forwarded is the one the button's Click supplied, not this control, so
        ' subscribers checking sender see the button.
        RaiseEvent CheckUpdatesClick(sender, e)
    End Sub

    '----------------------------------------------------------------------
    Private Sub buttonSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSupport.Click
        RaiseEvent SupportClick(sender, e)
    End Sub

    '----------------------------------------------------------------------
    Private Sub buttonAboutMelretro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAboutMelretro.Click
        ' AboutMelretroClick and AboutClick are separate events, so a host must subscribe to each
        ' one it needs.
        RaiseEvent AboutMelretroClick(sender, e)
    End Sub

    '----------------------------------------------------------------------
    Private Sub buttonPScom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonPScom.Click
        RaiseEvent PScomClick(sender, e)
    End Sub

    '----------------------------------------------------------------------
    Private Sub buttonAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAbout.Click
        ' Each handler is bound through its Handles clause, so renaming a button means updating
        ' that clause too.
        RaiseEvent AboutClick(sender, e)
    End Sub

End Class
End Namespace
