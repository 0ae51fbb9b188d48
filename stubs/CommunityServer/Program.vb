' Stand-in for the community script-sharing web service (its server side is not available).
' It serves, on 127.0.0.1 only:
'   GET  /rss[?q=words]   RSS 2.0 feed of the shared scripts (q: only items whose title or
'                         description contains every word)
'   POST /upload          form fields username, key, title, description, filename, script;
'                         answers the address of the new post, or 401 without user name/key
'                         (or with a key other than the one given by --key)
'   GET  /scripts/{id}    the script text;  GET /posts/{id}  a page about the post
' Usage: CommunityServer [--port=8765] [--key=secret]
Imports System.Net
Imports System.Text
Imports System.Web

Namespace CommunityServer

    Module Program

        Private Class SharedScript
            Public Id As Integer
            Public Title As String
            Public Description As String
            Public Author As String
            Public FileName As String
            Public Script As String
            Public Posted As DateTime
        End Class

        Private ReadOnly scripts As New List(Of SharedScript)
        Private ReadOnly gate As New Object
        Private baseUrl As String
        Private requiredKey As String = ""

        Function Main(ByVal args As String()) As Integer
            Dim port As Integer = 8765
            For Each a As String In args
                If a.StartsWith("--port=") Then port = Integer.Parse(a.Substring(7))
                If a.StartsWith("--key=") Then requiredKey = a.Substring(6)
            Next
            baseUrl = "http://127.0.0.1:" & port & "/"

            Dim listener As New HttpListener
            listener.Prefixes.Add(baseUrl)
            listener.Start()
            Console.WriteLine("listening on " & baseUrl)
            Do
                Dim context As HttpListenerContext = listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Handle(context))
            Loop
        End Function

        Private Function AddScript(ByVal title As String, ByVal description As String, ByVal author As String, ByVal fileName As String, ByVal script As String) As SharedScript
            SyncLock gate
                Dim s As New SharedScript With {.Id = scripts.Count + 1, .Title = title, .Description = description, .Author = author,
                                                .FileName = fileName, .Script = script, .Posted = DateTime.UtcNow}
                scripts.Add(s)
                Return s
            End SyncLock
        End Function

        Private Sub Handle(ByVal context As HttpListenerContext)
            Dim request = context.Request
            Dim response = context.Response
            Try
                Dim path As String = request.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant
                If request.HttpMethod = "GET" AndAlso (path = "" OrElse path = "/rss") Then
                    Send(response, 200, "application/rss+xml", Feed(request.QueryString("q")))
                ElseIf request.HttpMethod = "POST" AndAlso path = "/upload" Then
                    Upload(request, response)
                ElseIf request.HttpMethod = "GET" AndAlso (path.StartsWith("/scripts/") OrElse path.StartsWith("/posts/")) Then
                    Dim s As SharedScript = Find(path.Substring(path.LastIndexOf("/"c) + 1))
                    If s Is Nothing Then
                        Send(response, 404, "text/plain", "not found")
                    ElseIf path.StartsWith("/scripts/") Then
                        Send(response, 200, "text/plain", s.Script)
                    Else
                        Send(response, 200, "text/html", "<html><head><title>" & HttpUtility.HtmlEncode(s.Title) & "</title></head><body><h1>" &
                             HttpUtility.HtmlEncode(s.Title) & "</h1><p>" & HttpUtility.HtmlEncode(s.Description) & "</p><pre>" &
                             HttpUtility.HtmlEncode(s.Script) & "</pre></body></html>")
                    End If
                Else
                    Send(response, 404, "text/plain", "not found")
                End If
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString)
                Try
                    Send(response, 500, "text/plain", ex.Message)
                Catch
                End Try
            End Try
        End Sub

        Private Function Find(ByVal id As String) As SharedScript
            Dim n As Integer
            If Not Integer.TryParse(id, n) Then Return Nothing
            SyncLock gate
                Return scripts.FirstOrDefault(Function(s) s.Id = n)
            End SyncLock
        End Function

        Private Sub Upload(ByVal request As HttpListenerRequest, ByVal response As HttpListenerResponse)
            Dim body As String
            Using reader As New IO.StreamReader(request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Dim form = HttpUtility.ParseQueryString(body)
            Dim user As String = If(form("username"), "").Trim
            Dim key As String = If(form("key"), "").Trim
            If user = "" OrElse key = "" OrElse (requiredKey <> "" AndAlso key <> requiredKey) Then
                Send(response, 401, "text/plain", "user name or key not accepted")
                Return
            End If
            Dim title As String = If(form("title"), "").Trim
            Dim script As String = If(form("script"), "")
            If title = "" OrElse script = "" Then
                Send(response, 400, "text/plain", "title and script are required")
                Return
            End If
            Dim s = AddScript(title, If(form("description"), ""), user, If(form("filename"), title & ".ps1"), script)
            Console.WriteLine("uploaded " & s.Id & ": " & s.Title & " by " & s.Author)
            Send(response, 200, "text/plain", baseUrl & "posts/" & s.Id)
        End Sub

        Private Function Feed(ByVal query As String) As String
            Dim words As String() = If(query, "").ToLowerInvariant.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim items As New List(Of XElement)
            SyncLock gate
                For Each s In scripts.OrderByDescending(Function(x) x.Id)
                    Dim text As String = (s.Title & " " & s.Description).ToLowerInvariant
                    If words.All(Function(w) text.Contains(w)) Then
                        items.Add(New XElement("item",
                                               New XElement("title", s.Title),
                                               New XElement("link", baseUrl & "posts/" & s.Id),
                                               New XElement("guid", baseUrl & "scripts/" & s.Id),
                                               New XElement("pubDate", s.Posted.ToString("r", System.Globalization.CultureInfo.InvariantCulture)),
                                               New XElement("description", s.Description),
                                               New XElement("author", s.Author)))
                    End If
                Next
            End SyncLock
            Dim doc As New XDocument(New XElement("rss", New XAttribute("version", "2.0"),
                                                  New XElement("channel",
                                                               New XElement("title", "Community Scripts"),
                                                               New XElement("link", baseUrl),
                                                               New XElement("description", "Scripts shared by the community"),
                                                               items)))
            Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & doc.ToString()
        End Function

        Private Sub Send(ByVal response As HttpListenerResponse, ByVal status As Integer, ByVal contentType As String, ByVal text As String)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
            response.StatusCode = status
            response.ContentType = contentType & "; charset=utf-8"
            response.ContentLength64 = bytes.Length
            response.OutputStream.Write(bytes, 0, bytes.Length)
            response.OutputStream.Close()
        End Sub

    End Module

End Namespace
