' Hosts a markup label for this form. It supplies the built-in help image when the markup asks for
' image source "f1". It turns a clicked link written as "id:content" into an onLinkClick event
' that carries both parts. Errors in either handler are written to the log and are not rethrown.
Imports ActiproSoftware.MarkupLabel

Imports PSP.Commands
Imports System.Resources.ResXResourceReader
Imports System.Resources
Imports System.Drawing
Imports System.Drawing.Bitmap

Public Class fToolip
    Friend Event onLinkClick(ByVal id As String, ByVal content As String)


    Private Sub MarkupLabel1_DownloadImage(ByVal sender As Object, ByVal e As ActiproSoftware.MarkupLabel.MarkupLabelDownloadImageEventArgs) Handles MarkupLabel1.DownloadImage
        Try
            ' The source is lowercased, so "F1" also matches. Any other source leaves e.Image
            ' unset.
            Select Case e.Element.Src.ToLower
                Case "f1"
                    e.Image = My.Resources.help2
            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    Private Sub fToolip_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub

    Private Sub MarkupLabel1_LinkClick(ByVal sender As Object, ByVal e As ActiproSoftware.MarkupLabel.MarkupLabelLinkClickEventArgs) Handles MarkupLabel1.LinkClick

        Dim fields() As String = Nothing
        fields = Nothing
        Try

            ' For example, "open:42" raises ("open", "42"). With "a:b:c", anything after the
            ' second colon is dropped.
            fields = e.Element.HRef.Split(":")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        If fields Is Nothing Then Return
        ' A link without a colon splits into one piece and raises no event.
        If fields.Length < 2 Then Return
        Application.DoEvents()
        RaiseEvent onLinkClick(fields(0), fields(1))

    End Sub
End Class
