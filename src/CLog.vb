''' <summary>
''' Writes the program's log file. Each call appends one time-stamped entry to PowerShellPlus.log
''' in the per-user data folder. A failure to write is swallowed, because callers log from their
''' own Catch blocks.
''' </summary>
Friend Class CLog
    Private Shared _locker As New Object

    Friend Shared ReadOnly Property LogFile() As String
        Get
            Return IO.Path.Combine(PermissionCheck.PermissionChecker.globalbase, "PowerShellPlus.log")
        End Get
    End Property

    Friend Shared Sub WriteLog(ByVal text As String)
        Try
            SyncLock _locker
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(LogFile))
                IO.File.AppendAllText(LogFile, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & vbCrLf)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
End Class
