' Remoting configurations kept in the running program's Remoting window.
<Collection("App")>
Public Class RemoteSetupAppTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' Job: keep remoting configurations: Add in the Remoting window opens the set-up dialog; a
    ' configuration without a name is refused with a message and the dialog stays open with what
    ' was typed; once named, the configuration is listed in the window.
    <Fact>
    Public Sub AddedConfigurationNeedsANameAndIsListed()
        Dim name As String = "Lab" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim uc = _app.App.UserControlRemote
        Dim restore = _app.ShowToolWindow(uc)
        Dim kept As String = ""
        Try
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(uc.ToolStripButtonAdd),
                                                             Sub(f)
                                                                 CType(f, dlgRemoteSetup).TextBoxXComputers.Text = "srv9"
                                                                 CType(f, dlgRemoteSetup).OK_Button.PerformClick()
                                                             End Sub,
                                                             Sub(f) f.Close(),
                                                             Sub(f)
                                                                 Dim d = CType(f, dlgRemoteSetup)
                                                                 kept = d.TextBoxXComputers.Text
                                                                 d.TextBoxXSetupName.Text = name
                                                                 d.OK_Button.PerformClick()
                                                             End Sub))
            Assert.Equal({"Add Remoting Configuration", "Remoting Configuration Invalid", "Add Remoting Configuration"}, seen.ToArray)
            Assert.Equal("srv9", kept)
            Assert.Contains(name, _app.Ui(Function() uc.DataGridViewXRemote.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray))
        Finally
            _app.Ui(Sub() uc.RemoveRemote(name))
            restore()
        End Try
    End Sub
End Class
