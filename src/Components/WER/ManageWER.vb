' Excludes the running executable from Windows Error Reporting for the current user only by
' calling the native wer.dll export. On major OS versions below 6 it returns -1 without calling
' wer.dll, and any exception from the call is logged rather than thrown.
Namespace Components.WER
Public Class ManageWER
#Region " Declarations "

    <System.Runtime.InteropServices.DllImport _
        ("wer.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
         SetLastError:=True)> _
    Private Shared Function WerAddExcludedApplication(ByVal exeName As String, _
      ByVal allUsers As Boolean) As Int32
    End Function

#End Region

#Region " Private Methods "

    Friend Shared Function DisableWER() As Integer
        If Environment.OSVersion.Version.Major < 6 Then
            Return -1
        End If

        Dim res As Integer

        Try
            res = WerAddExcludedApplication(System.AppDomain.CurrentDomain.FriendlyName, False)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        ' If the native call throws, res keeps its default of 0, so the caller gets 0 back.
        Return res
    End Function

#End Region

End Class
End Namespace
