Imports System.Text

''' <summary>
''' Small string helpers shared by the options dialog and the console screenshot.
''' </summary>
Module helpers
    ''' <summary>
    ''' True for an absolute http or https URL, e.g. "http://timestamp.example.com".
    ''' </summary>
    Public Function IsValidUrlString(ByVal url As String) As Boolean
        Dim result As Uri = Nothing
        If Not Uri.TryCreate(url.Trim, UriKind.Absolute, result) Then Return False
        Return result.Scheme = Uri.UriSchemeHttp OrElse result.Scheme = Uri.UriSchemeHttps
    End Function

    ''' <summary>
    ''' Wraps an HTML fragment in the clipboard's HTML format: a header with the byte offsets of the
    ''' document and of the fragment, counted in UTF-8.
    ''' </summary>
    Public Function MakeClipboardHtmlFragment(ByVal fragment As String) As String
        Const header As String = "Version:0.9" & vbCrLf & "StartHTML:{0:0000000000}" & vbCrLf & "EndHTML:{1:0000000000}" & vbCrLf & _
            "StartFragment:{2:0000000000}" & vbCrLf & "EndFragment:{3:0000000000}" & vbCrLf
        Const pre As String = "<html><body>" & vbCrLf & "<!--StartFragment-->"
        Const post As String = "<!--EndFragment-->" & vbCrLf & "</body></html>"
        Dim headerLength As Integer = String.Format(header, 0, 0, 0, 0).Length
        Dim startFragment As Integer = headerLength + Encoding.UTF8.GetByteCount(pre)
        Dim endFragment As Integer = startFragment + Encoding.UTF8.GetByteCount(fragment)
        Dim endHtml As Integer = endFragment + Encoding.UTF8.GetByteCount(post)
        Return String.Format(header, headerLength, endHtml, startFragment, endFragment) & pre & fragment & post
    End Function
End Module
