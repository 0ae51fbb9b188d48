' Shows an RSS news feed as a stack of clickable feature items in a panel and passes clicks on to
' the host. RefreshNews loads proxy settings from user settings and takes the feed URL from the
' Links label. It passes both to GetRss, which reads the /rss/channel/item nodes into post
' objects. Each post becomes a UserControlFeatureItem whose click is relayed through navgateClick
' with the post's URL. An empty result shows a single notice item instead, and errors in either
' step are written to the log rather than thrown.
Imports System.Xml
Public Class UserControlNews

#Region "Events"
    ''' <summary>
    ''' Raised with this control as sender and the clicked item's Links value as url.
    ''' </summary>
    Public Event navgateClick(ByVal sender As System.Object, ByVal url As String)
#End Region

#Region "Properties"
    ''' <summary>
    ''' The label text doubles as storage for the feed URL that RefreshNews downloads.
    ''' </summary>
    Public Property Links() As String
        Get
            Return Me.LabelXLinks.Text
        End Get
        Set(ByVal value As String)
            Me.LabelXLinks.Text = value
        End Set
    End Property
    Private _isProxyServer As Boolean = False
    ''' <summary>
    ''' Holds the host with ":port" appended once InitProxySettings has run.
    ''' </summary>
    Private _proxyServer As String = ""
    Private _proxyPort As String = ""
    Private _proxyUser As String = ""
    Private _proxyPassword As String = ""

    ''' <summary>
    ''' Settings are read again on every refresh, so changes take effect the next time the feed
    ''' loads. Example: server "host" and port "8080" give "host:8080", while an empty port leaves
    ''' "host" as it is.
    ''' </summary>
    Private Sub InitProxySettings()
        Me._isProxyServer = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.IsProxyServer)
        Me._proxyServer = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyServer)
        Me._proxyPort = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPort)
        If Me._proxyPort <> "" Then
            Me._proxyServer += ":" & Me._proxyPort
        End If

        Me._proxyUser = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyUser)
        ' The stored password is kept encrypted and is decrypted here before it is passed to
        ' GetRss.
        Me._proxyPassword = ClassEncrypt.Decrypt(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPassword))
    End Sub
#End Region
    Public Sub RefreshNews()
        Try
            InitProxySettings()
            ' Layout is suspended while the panel is emptied and refilled, so the items are laid
            ' out once rather than after each add.
            Me.PanelExNews.SuspendLayout()
            Me.PanelExNews.Controls.Clear()
            Dim dummy As Boolean = False
            Dim getrssurl As String = Me.LabelXLinks.Text
            ' GetRss returns an empty list when the proxy stream is Nothing or when an error
            ' occurs before the first item is added, which leads to the notice branch below.
            Dim posts As List(Of CommunityScripts.Post) = GetRss(getrssurl, _isProxyServer, _proxyServer, dummy, _proxyUser, _proxyPassword)
            Dim ufi As UserControlFeatureItem
            If posts.Count = 0 Then
                ufi = New UserControlFeatureItem
                ufi.State = UserControlFeatureItem.FeatureState.NeutralizedAlternateBackColor
                ufi.Title = "<b>Not able to retrieve the RSS feed</b>"
                ufi.Description = "Check your Internet connection or Proxy setting in PowerShell Plus User Settings. Once your Internet connection is restored, unselect and reselect the News feed to retry."
                ufi.Dock = DockStyle.Top
                Me.PanelExNews.Controls.Add(ufi)
            Else
                For Each p As CommunityScripts.Post In posts
                    ufi = New UserControlFeatureItem
                    ufi.State = UserControlFeatureItem.FeatureState.NeutralizedAlternateBackColor
                    ' The title is bold HTML for the feature item, and the date is shown in long
                    ' local date and time format.
                    ufi.Title = "<b>" & p.Title & "</b> - " & p.Date.ToLongDateString & " " & p.Date.ToLongTimeString
                    ' Feed descriptions often carry HTML, so tags are removed before display.
                    ufi.Description = StripHTML(p.Body)
                    ufi.Links = p.Url
                    ufi.Dock = DockStyle.Top
                    ' Every item is wired to the same handler, which finds the URL through the
                    ' sender.
                    AddHandler ufi.featureClick, AddressOf featureItem_MouseClick
                    Me.PanelExNews.Controls.Add(ufi)
                Next
            End If

            ' Top-docked controls stack according to their z-order, so this pass reorders the
            ' items and sets the order in which they appear.
            For Each ctrl As Control In Me.PanelExNews.Controls
                ctrl.BringToFront()
            Next
            Me.PanelExNews.ResumeLayout()
            Me.PanelExNews.Refresh()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source & vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Function StripHTML(ByVal inputString As String) As String
        ' Lazy match: "<b>x</b>" becomes "x". Entities such as &amp; stay as written.
        Dim pat As String = "<.*?>"
        ' Replace the matched text in the InputText using the replacement pattern
        Dim result As String = System.Text.RegularExpressions.Regex.Replace(inputString, pat, "")
        ' Return the modified string
        Return result
    End Function

    Private Sub featureItem_MouseClick(ByVal sender As System.Object, ByVal title As String)

        ' The title argument is not passed on; the URL comes from the sender's Links.
        RaiseEvent navgateClick(Me, (TryCast(sender, UserControlFeatureItem).Links))

    End Sub


    ''' <summary>
    ''' Loads the feed either through the helper's proxy stream or straight from the URL. Each child
    ''' element of an item is then mapped by name, and a repeated element overwrites the earlier
    ''' value.
    ''' </summary>
    Public Function GetRss(ByVal sUrl As String, ByVal isProxyServer As Boolean, ByVal ProxyServer As String, ByRef proxyPass As Boolean, ByVal proxyUser As String, ByVal proxyPassword As String) As List(Of CommunityScripts.Post)

        Dim helper As CommunityScripts.MediaGalleryHelper = New CommunityScripts.MediaGalleryHelper
        Dim posts As New List(Of CommunityScripts.Post)
        Dim scripts As ArrayList = New ArrayList
        Try
            Dim nodeId As Integer = 1
            'Create an XmlDocument
            Dim xml As XmlDocument = New XmlDocument

            If isProxyServer Then
                Dim stream As System.IO.Stream = helper.GetStreamForUri(sUrl, ProxyServer, proxyUser, proxyPassword)
                If stream IsNot Nothing Then
                    Dim xmlReader As XmlTextReader

                    xmlReader = New XmlTextReader(stream)
                    ' Clearing the resolver keeps the reader from fetching external DTDs or
                    ' entities that the feed references.
                    xmlReader.XmlResolver = Nothing
                    Try
                        xml.Load(xmlReader)
                    Finally
                        xmlReader.Close()
                    End Try

                Else
                    ' This is the only place proxyPass is assigned, so a successful load leaves
                    ' the caller's value unchanged.
                    proxyPass = False
                    Return posts
                End If
            Else
                Dim xmlReader2 As XmlTextReader = New XmlTextReader(sUrl)
                xmlReader2.XmlResolver = Nothing
                Try
                    xml.Load(xmlReader2)
                Finally
                    xmlReader2.Close()
                End Try
            End If


            Dim s As String = "/rss/channel/item"
            Dim nodes As XmlNodeList = xml.SelectNodes(s)

            For Each node As XmlNode In nodes
                ' Items with no children are skipped, so the result can be shorter than the node
                ' list.
                If node.HasChildNodes Then
                    Dim post As CommunityScripts.msPost = New CommunityScripts.msPost
                    Dim attachment As CommunityServer.WebServices.Common.Attachment = New CommunityServer.WebServices.Common.Attachment
                    For Each childNode As XmlNode In node.ChildNodes
                        Select Case childNode.Name
                            Case "title"
                                post.Title = childNode.InnerText
                            Case "link"
                                post.Url = childNode.InnerText
                            Case "guid"
                                post.Attachment = attachment
                                post.Attachment.Endpoint = childNode.InnerText
                                Dim link As String = post.Attachment.Endpoint
                                post.Script = Nothing
                            Case "pubDate"
                                ' A pubDate that Convert.ToDateTime cannot parse throws and ends
                                ' the loop, but the posts added before it are still returned.
                                post.Date = Convert.ToDateTime(childNode.InnerText)
                            Case "description"
                                post.Body = childNode.InnerText
                            Case "author"
                                post.AuthorName = childNode.InnerText
                        End Select
                    Next
                    post.Provider = CommunityScripts.SearchProvider.Gallery

                    posts.Add(post)
                End If
            Next

        Catch ex As Exception
            'Log the Error

            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source & vbCrLf + ex.StackTrace)

        End Try
        ' After a caught error, the list holds whatever items were parsed before the failure.
        Return posts
    End Function

End Class
