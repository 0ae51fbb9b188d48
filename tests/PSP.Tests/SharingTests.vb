Imports System.Net
Imports System.Net.Sockets

<Collection("App")>
Public Class SharingTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly server As Process
    Private ReadOnly baseUrl As String
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    ' The community stand-in (stubs/CommunityServer) runs beside the tests on a free local port; the
    ' client classes find it through PSP_COMMUNITY_URL.
    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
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

    ''' <summary>
    ''' Opens the script in the main window and clicks Submit Script with the stored account
    ''' user/key; the wizard that opens is given to wizard, what it opens to the further steps.
    ''' Returns the captions of the windows seen. The account settings and the window are as
    ''' before afterwards.
    ''' </summary>
    Private Function Submit(ByVal script As String, ByVal user As String, ByVal key As String, ByVal ParamArray steps() As Action(Of Form)) As List(Of String)
        Dim app = fx.App
        Dim old = fx.Ui(Function() {UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadUserName), UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadKey)})
        Try
            Return fx.Ui(Function()
                             UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadUserName, user)
                             UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadKey, key)
                             app.OpenFile(script)
                             Return RemoteTests.Answer(Sub() fx.Click(app.ButtonItemSubmitScript), steps)
                         End Function)
        Finally
            fx.Ui(Sub()
                      UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadUserName, old(0))
                      UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadKey, old(1))
                      app.BarMainApp.CloseDockTab(app.BarMainApp.SelectedDockContainerItem)
                  End Sub)
        End Try
    End Function

    ''' <summary>
    ''' Adds a feed on the main window's start page (its Add button and dialog) and clicks it;
    ''' returns the items its news tab lists. The feed and its tab are removed again.
    ''' </summary>
    Private Function ReadFeed(ByVal url As String) As List(Of UserControlFeatureItem)
        Dim page = fx.App.UserControlStartPage1
        Return fx.Ui(Function()
                         RemoteTests.Answer(Sub() fx.Click(page.ButtonItemAdd), Sub(f)
                                                                                  Dim dlg = CType(f, FormNews)
                                                                                  dlg.TextBoxTitle.Text = "Community"
                                                                                  dlg.TextBoxLinks.Text = url
                                                                                  dlg.OK_Button.PerformClick()
                                                                              End Sub)
                         Dim item = page.ItemPanelNews.Items.OfType(Of DevComponents.DotNetBar.CheckBoxItem).Single(Function(i) CStr(i.Tag) = url)
                         fx.Click(item)
                         Dim tab = page.TabControlStart.Tabs.Cast(Of DevComponents.DotNetBar.TabItem).Single(Function(t) CStr(t.Tag) = url)
                         Dim items = CType(tab.AttachedControl.Controls(0), UserControlNews).PanelExNews.Controls.OfType(Of UserControlFeatureItem).ToList()
                         page.TabControlStart.Tabs.Remove(tab)
                         page.ItemPanelNews.Items.Remove(item)
                         Return items
                     End Function)
    End Function

    ' Job: submit a script to the online community: Submit Script sends the open script to the
    ' gallery service (the stand-in reports each post it takes).
    <Fact>
    Public Sub SubmittedScriptIsPostedToTheCommunityGallery()
        Dim script As String = Path.Combine(folder, "Get-Uptime.ps1")
        File.WriteAllText(script, "(Get-Date) - (Get-CimInstance Win32_OperatingSystem).LastBootUpTime")
        Dim seen = Submit(script, "alice", "letmein", Sub(f)
                                                          Dim wizard = CType(f, CommunityScripts.WizardUpload)
                                                          wizard.TextBoxTitle.Text = "Get-Uptime"
                                                          wizard.Upload_Button.PerformClick()
                                                      End Sub, Sub(f) f.Close())
        Assert.Equal(2, seen.Count)
        Dim posted = server.StandardOutput.ReadLineAsync()
        Assert.True(posted.Wait(10000))
        Assert.Equal("uploaded 1: Get-Uptime by alice", posted.Result)
    End Sub

    ' Job: publish a script to a network share (ribbon Publish Script): what the editor holds,
    ' unsaved edits too, is copied to the file chosen in the share.
    <Fact>
    Public Sub PublishedScriptIsCopiedToTheShare()
        Dim target As String = Path.Combine(folder, "Published.ps1")
        Dim app = fx.App
        Dim seen = fx.Ui(Function()
                             app.CreateNewDocumentTab()
                             app._activeEdit.Document.Text = "Get-Date # published"
                             Dim asked = RemoteTests.Answer(Sub() fx.Click(app.ButtonItemPublishScript), DocumentsTests.FileName(target))
                             app._activeEdit.Document.Modified = False
                             app.BarMainApp.CloseDockTab(app.BarMainApp.SelectedDockContainerItem)
                             Return asked
                         End Function)
        Assert.Equal({"Publish Shared Script"}, seen.ToArray)
        Assert.Equal("Get-Date # published", File.ReadAllText(target))
    End Sub

    ' Job: read the community news feed on the start page: one item per post, the newest on top.
    <Fact>
    Public Sub NewsFeedShowsThePostsNewestFirst()
        Using web As New WebClient
            For Each title In {"Get-DiskSpace", "Get-Newest"}
                web.UploadValues(baseUrl & "upload", New Specialized.NameValueCollection From {{"username", "bob"}, {"key", "letmein"}, {"title", title}, {"description", "About " & title}, {"script", "1"}})
            Next
        End Using
        Dim items = ReadFeed(baseUrl & "rss")
        Assert.Equal(2, items.Count)
        Dim newest = items.Single(Function(i) i.Title.StartsWith("<b>Get-Newest</b>"))
        Dim older = items.Single(Function(i) i.Title.StartsWith("<b>Get-DiskSpace</b>"))
        Assert.True(newest.Top < older.Top)
        Assert.Equal("About Get-DiskSpace", older.Description)
        Assert.Equal(baseUrl & "posts/1", older.Links)
    End Sub

    ' A rejected upload key keeps the wizard open with a message; an unreachable feed shows one
    ' notice item instead of posts.
    <Fact>
    Public Sub FailedUploadAndUnreachableFeedAreReported()
        Dim script As String = Path.Combine(folder, "a.ps1")
        File.WriteAllText(script, "1")
        Dim status As String = "", open As Boolean = False
        Submit(script, "alice", "wrong", Sub(f)
                                             Dim wizard = CType(f, CommunityScripts.WizardUpload)
                                             wizard.Upload_Button.PerformClick()
                                             status = wizard.LabelStatus.Text
                                             open = wizard.Visible
                                             wizard.Close()
                                         End Sub)
        Assert.Equal("The user name or upload key was not accepted.", status)
        Assert.True(open)
        Dim items = ReadFeed("http://127.0.0.1:" & FreePort() & "/rss")
        Assert.Equal(1, items.Count)
        Assert.Contains("Not able to retrieve the RSS feed", items(0).Title)
    End Sub
End Class
