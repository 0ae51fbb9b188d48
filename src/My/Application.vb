Namespace My

    ''' <summary>
    ''' The start: MyType WindowsForms runs the main window PSPlusApp (its default instance), which
    ''' shows its own splash screen and decides itself whether it is the first instance.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.PSPlusApp
        End Sub

    End Class

End Namespace
