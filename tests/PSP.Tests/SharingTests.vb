Imports System.Net
Imports System.Net.Sockets

Public Class SharingTests
    Implements IDisposable

    Private ReadOnly server As Process
    Private ReadOnly baseUrl As String
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    ' The community stand-in (stubs/CommunityServer) runs beside the tests on a free local port; the
    ' client classes find it through PSP_COMMUNITY_URL.
    Public Sub New()
        Directory.CreateDirectory(folder)
        Dim port As Integer = FreePort()
        baseUrl = "http://127.0.0.1:" & port & "/"
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CommunityServer.exe")
        If Not File.Exists(exe) Then Throw New FileNotFoundException("the tests need stubs/CommunityServer built beside them", exe)
        Dim onMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        server = Process.Start(New ProcessStartInfo(If(onMono, "mono", exe), If(onMono, """" & exe & """ ", "") & "--port=" & port & " --key=letmein") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine() ' "listening on ..."
        Environment.SetEnvironmentVariable("PSP_COMMUNITY_URL", baseUrl)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopAnswering()
        server.Kill()
        server.WaitForExit()
        Environment.SetEnvironmentVariable("PSP_COMMUNITY_URL", Nothing)
    End Sub

    Friend Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' A mail server for one connection on a free local port; the task gives every line the
    ''' client sent.
    ''' </summary>
    Friend Shared Function SmtpOnce(ByRef port As Integer) As Threading.Tasks.Task(Of String)
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        port = CType(l.LocalEndpoint, IPEndPoint).Port
        Return Threading.Tasks.Task.Run(Function()
                                            Dim said As New Text.StringBuilder
                                            Using c = l.AcceptTcpClient(), s = c.GetStream(), r As New StreamReader(s), w As New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                w.WriteLine("220 localhost")
                                                Dim inData As Boolean = False
                                                Dim line As String = r.ReadLine()
                                                Do While line IsNot Nothing
                                                    said.AppendLine(line)
                                                    If inData Then
                                                        If line = "." Then inData = False : w.WriteLine("250 OK")
                                                    ElseIf line.StartsWith("DATA") Then
                                                        inData = True : w.WriteLine("354 Go ahead")
                                                    ElseIf line.StartsWith("QUIT") Then
                                                        w.WriteLine("221 Bye") : Exit Do
                                                    Else
                                                        w.WriteLine("250 OK")
                                                    End If
                                                    line = r.ReadLine()
                                                Loop
                                            End Using
                                            l.Stop()
                                            Return said.ToString()
                                        End Function)
    End Function

    Private Shared ReadOnly answering As New List(Of Timer)

    ''' <summary>
    ''' Answers the modal dialogs this thread shows, in order, with the given results (any further
    ''' one with Cancel) until StopAnswering or the next Answer; fill may type into a dialog first. Returns the
    ''' captions of the dialogs answered.
    ''' </summary>
    Friend Shared Function Answer(ByVal fill As Action(Of Form), ByVal ParamArray results() As DialogResult) As List(Of String)
        StopAnswering()
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                               If f Is Nothing OrElse f.DialogResult <> DialogResult.None Then Return
                               seen.Add(f.Text)
                               If fill IsNot Nothing AndAlso seen.Count <= results.Length Then fill(f)
                               f.DialogResult = If(seen.Count <= results.Length, results(seen.Count - 1), DialogResult.Cancel)
                           End Sub
        answering.Add(t)
        t.Start()
        Return seen
    End Function

    Friend Shared Sub StopAnswering()
        For Each t In answering
            t.Dispose()
        Next
        answering.Clear()
    End Sub

    ' Job: submit a script to the online community (WizardUpload posts it to the gallery service).
    <Fact>
    Public Sub SubmittedScriptIsPostedToTheCommunityGallery()
        Dim script As String = Path.Combine(folder, "Get-Uptime.ps1")
        File.WriteAllText(script, "(Get-Date) - (Get-CimInstance Win32_OperatingSystem).LastBootUpTime")
        Using wizard As New CommunityScripts.WizardUpload
            wizard.filepath = script
            wizard.UploadUserName = "alice"
            wizard.UploadKey = "letmein"
            wizard.Show()
            Dim dialogs = Answer(Nothing, DialogResult.OK)
            wizard.Upload_Button.PerformClick()
            Assert.Equal(1, dialogs.Count)
            Assert.Equal(DialogResult.OK, wizard.DialogResult)
        End Using
        Using web As New WebClient
            Dim feed As String = web.DownloadString(baseUrl & "rss?q=Get-Uptime")
            Assert.Contains("<author>alice</author>", feed)
            Assert.Contains("LastBootUpTime", web.DownloadString(baseUrl & "scripts/2"))
        End Using
    End Sub

    ' Job: read the community news feed: one item per post, the newest on top.
    <Fact>
    Public Sub NewsFeedShowsThePostsNewestFirst()
        Using web As New WebClient
            web.UploadValues(baseUrl & "upload", New Specialized.NameValueCollection From {{"username", "bob"}, {"key", "letmein"}, {"title", "Get-Newest"}, {"script", "1"}})
        End Using
        Using f As New Form With {.Height = 600}, news As New UserControlNews With {.Dock = DockStyle.Fill}
            f.Controls.Add(news)
            f.Show()
            news.Links = baseUrl & "rss"
            news.RefreshNews()
            Dim items = news.PanelExNews.Controls.OfType(Of UserControlFeatureItem).ToList()
            Assert.Equal(2, items.Count)
            Dim newest = items.Single(Function(i) i.Title.StartsWith("<b>Get-Newest</b>"))
            Dim older = items.Single(Function(i) i.Title.StartsWith("<b>Get-DiskSpace</b>"))
            Assert.True(newest.Top < older.Top)
            Assert.Equal("Lists the free space of every fixed drive.", older.Description)
            Assert.Equal(baseUrl & "posts/1", older.Links)
        End Using
    End Sub

    ' A rejected upload key keeps the wizard open with a message; an unreachable feed shows one
    ' notice item instead of posts.
    <Fact>
    Public Sub FailedUploadAndUnreachableFeedAreReported()
        Dim script As String = Path.Combine(folder, "a.ps1")
        File.WriteAllText(script, "1")
        Using wizard As New CommunityScripts.WizardUpload
            wizard.filepath = script
            wizard.UploadUserName = "alice"
            wizard.UploadKey = "wrong"
            wizard.Show()
            wizard.Upload_Button.PerformClick()
            Assert.Equal("The user name or upload key was not accepted.", wizard.LabelStatus.Text)
            Assert.True(wizard.Visible)
        End Using
        Using f As New Form, news As New UserControlNews
            f.Controls.Add(news)
            f.Show()
            news.Links = "http://127.0.0.1:" & FreePort() & "/rss"
            news.RefreshNews()
            Dim items = news.PanelExNews.Controls.OfType(Of UserControlFeatureItem).ToList()
            Assert.Equal(1, items.Count)
            Assert.Contains("Not able to retrieve the RSS feed", items(0).Title)
        End Using
    End Sub
End Class
