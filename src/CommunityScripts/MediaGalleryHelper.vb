Imports System.IO
Imports System.Net

Namespace Global.CommunityScripts

    ''' <summary>
    ''' Reads feeds and files of the script gallery over HTTP.
    ''' </summary>
    Public Class MediaGalleryHelper

        ''' <summary>
        ''' The gallery service's base address. The environment variable PSP_COMMUNITY_URL or the
        ''' appSettings key CommunityServiceUrl replace the default (e.g. for a local test server).
        ''' </summary>
        Friend Shared ReadOnly Property ServiceUrl As String
            Get
                Dim url As String = Environment.GetEnvironmentVariable("PSP_COMMUNITY_URL")
                If String.IsNullOrEmpty(url) Then url = System.Configuration.ConfigurationManager.AppSettings("CommunityServiceUrl")
                If String.IsNullOrEmpty(url) Then url = "http://powershell.com/cs/"
                If Not url.EndsWith("/") Then url &= "/"
                Return url
            End Get
        End Property

        ''' <summary>
        ''' Fetches the address through the given proxy ("host:port"); an empty proxy user means
        ''' the proxy needs no credentials. The whole answer is returned in memory, or Nothing
        ''' when the request fails (the error goes to ErrorLog).
        ''' </summary>
        Public Function GetStreamForUri(ByVal uri As String, ByVal proxyServer As String, ByVal proxyUser As String, ByVal proxyPassword As String) As Stream
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
                If Not String.IsNullOrEmpty(proxyServer) Then
                    Dim proxy As New WebProxy(proxyServer)
                    If Not String.IsNullOrEmpty(proxyUser) Then
                        proxy.Credentials = New NetworkCredential(proxyUser, proxyPassword)
                    Else
                        proxy.UseDefaultCredentials = True
                    End If
                    request.Proxy = proxy
                End If
                Using response As WebResponse = request.GetResponse()
                    Using s As Stream = response.GetResponseStream()
                        Dim ms As New MemoryStream
                        s.CopyTo(ms)
                        ms.Position = 0
                        Return ms
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteError("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the gallery's scripts into the folder (emptied first), one file per post of its
        ''' feed, named after the post's title; returns the folder's full path (in the system's own
        ''' notation).
        ''' </summary>
        Friend Shared Function FetchScripts(ByVal folder As String) As String
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
            Dim fetched As Boolean
            For Each post As msPost In New PSP.UserControlNews().GetRss(ServiceUrl & "rss", True, "", fetched, "", "")
                Dim script As Stream = New MediaGalleryHelper().GetStreamForUri(post.Attachment.Endpoint, "", "", "")
                If script IsNot Nothing Then File.WriteAllText(Path.Combine(folder, String.Join("_", post.Title.Split(Path.GetInvalidFileNameChars())) & ".ps1"), New StreamReader(script).ReadToEnd())
            Next
            Return Path.GetFullPath(folder)
        End Function

    End Class

End Namespace
