Namespace RalleNix.PowerShell.Threading
    ''' <summary>
    ''' Runs the console session off the UI thread; the BackgroundWorker API.
    ''' </summary>
    Friend Class ExtendedBackgroundWorker
        Inherits System.ComponentModel.BackgroundWorker
    End Class
End Namespace
