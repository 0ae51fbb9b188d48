' Replacement for the TracerX logging library: a named logger that appends what it is given to a log file.
Imports System.IO

Namespace TracerX

    Public Class Logger

        Private Shared ReadOnly _lock As New Object
        Private ReadOnly _name As String

        ''' <summary>The file every logger appends to (default: the program's name with .log in the temp folder).</summary>
        Public Shared Property LogFile As String = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName) & ".log")

        Private Sub New(ByVal name As String)
            _name = name
        End Sub

        Public Shared Function GetLogger(ByVal name As String) As Logger
            Return New Logger(name)
        End Function

        Public Sub Info(ByVal ParamArray items() As Object)
            Write("Info", items)
        End Sub

        Public Sub [Error](ByVal ParamArray items() As Object)
            Write("Error", items)
        End Sub

        Private Sub Write(ByVal level As String, ByVal items() As Object)
            Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & level & " " & _name & ": " & String.Concat(items)
            SyncLock _lock
                Try
                    File.AppendAllText(LogFile, line & Environment.NewLine)
                Catch ex As IOException
                    ' A log line that cannot be written is dropped; logging never stops the program.
                Catch ex As UnauthorizedAccessException
                End Try
            End SyncLock
        End Sub

    End Class

End Namespace
