Imports System.IO
Imports System.Text.RegularExpressions
Imports PSP.Components.CodeExpansion

''' <summary>
''' The help browser: pages of the compiled help file, reference pages that HelpPageGenerator
''' writes into the manpages folder on demand, a topic tree and a search box. Where the browser
''' control cannot render (no browser engine), pages are shown as plain text instead.
''' </summary>
Public Class WebHelp

    ''' <summary>
    ''' Raised with the address of every page shown.
    ''' </summary>
    Public Event eNavigated(ByVal url As String)

    Private _initialized As Boolean = False
    Private _canRender As Boolean = True

#Region "Init"

    ''' <summary>
    ''' Checks whether the browser can render and fills the topic tree. Later calls do nothing.
    ''' </summary>
    Public Sub DoInit()
        If _initialized Then Return
        _initialized = True
        Try
            ' Without an ActiveX browser (as under Mono) the control exists but shows nothing.
            Dim ax As Object = _htmlHelpControl.ActiveXInstance
        Catch ex As NotSupportedException
            _canRender = False
        End Try
        _htmlHelpControl.Visible = _canRender
        TextBoxPlain.Visible = Not _canRender
        Try
            UpdateTree()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the topic tree: the start page, then the cmdlets, about topics and providers the
    ''' code-completion database knows.
    ''' </summary>
    Public Sub UpdateTree()
        TreeViewTopics.BeginUpdate()
        Try
            TreeViewTopics.Nodes.Clear()
            Dim start As TreeNode = TreeViewTopics.Nodes.Add("Learning Center")
            start.Tag = New HelpTopic(HelpTopicKind.Page, GlobalVars._mainapp.helpLearningCenterPage)

            Dim db As DataSet = Database.GetMainDatabase()
            If db IsNot Nothing Then
                Dim cmdlets As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each table As String In New String() {"Cmdlets", "ModuleCommands"}
                    If db.Tables.Contains(table) Then
                        For Each row As DataRow In db.Tables(table).Rows
                            If Not IsDBNull(row("name")) Then cmdlets.Add(CStr(row("name")))
                        Next
                    End If
                Next
                AddTopics("Cmdlets", cmdlets, HelpTopicKind.Cmdlet)

                Dim abouts As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
                If db.Tables.Contains("About") Then
                    For Each row As DataRow In db.Tables("About").Rows
                        If Not IsDBNull(row("name")) Then abouts.Add(CStr(row("name")))
                    Next
                End If
                AddTopics("About Topics", abouts, HelpTopicKind.Cmdlet)

                Dim providers As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
                If db.Tables.Contains("Providers") Then
                    For Each row As DataRow In db.Tables("Providers").Rows
                        If Not IsDBNull(row("name")) Then providers.Add(CStr(row("name")))
                    Next
                End If
                AddTopics("Providers", providers, HelpTopicKind.Provider)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            TreeViewTopics.EndUpdate()
        End Try
    End Sub

    Private Sub AddTopics(ByVal title As String, ByVal names As IEnumerable(Of String), ByVal kind As HelpTopicKind)
        Dim group As TreeNode = TreeViewTopics.Nodes.Add(title)
        For Each name As String In names
            group.Nodes.Add(name).Tag = New HelpTopic(kind, name)
        Next
    End Sub

    Private Enum HelpTopicKind
        Page
        Cmdlet
        Provider
    End Enum

    Private Class HelpTopic
        Public ReadOnly Kind As HelpTopicKind
        Public ReadOnly Name As String
        Public Sub New(ByVal kind As HelpTopicKind, ByVal name As String)
            Me.Kind = kind
            Me.Name = name
        End Sub
    End Class

#End Region

#Region "Navigation"

    ''' <summary>
    ''' Shows a page of a compiled help file; an empty helpfile means the program's own help.
    ''' The page may carry an anchor ("Plugins.htm#PluginConfiguration").
    ''' </summary>
    Public Sub Navigate(ByVal helpfile As String, ByVal page As String)
        If String.IsNullOrEmpty(helpfile) Then helpfile = GlobalVars._mainapp.PSPhelpfilePath
        If Not File.Exists(helpfile) Then
            ShowMessage("Help page not available", "The help file " & helpfile & " was not found, so the page " & page & " cannot be shown.")
            Return
        End If
        Navigate("mk:@MSITStore:" & helpfile & "::/" & page.TrimStart("/"c))
    End Sub

    ''' <summary>
    ''' Shows a web address or a local page.
    ''' </summary>
    Public Sub Navigate(ByVal url As String)
        If _canRender Then
            _htmlHelpControl.Navigate(url)
            Return
        End If
        ' Plain-text view: only local pages can be read.
        Dim path As String = LocalPath(url)
        If path IsNot Nothing Then path = EnsurePage(path)
        If path IsNot Nothing AndAlso File.Exists(path) Then
            TextBoxPlain.Text = HtmlToText(File.ReadAllText(path))
        Else
            TextBoxPlain.Text = url & vbCrLf & vbCrLf & "This page cannot be shown here."
        End If
        RaiseEvent eNavigated(url)
    End Sub

    ''' <summary>
    ''' Shows the reference page of a cmdlet or topic, writing it first if needed. When there is
    ''' none, a search for the name is shown instead.
    ''' </summary>
    Public Sub ShowCmdlet(ByVal topic As String)
        Dim page As String = Nothing
        Try
            Dim name As String = Database.ResolveTopic(topic)
            page = EnsurePage(Path.Combine(GlobalVars._manpagesfolder, name & ".htm"))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        If page Is Nothing Then
            Search(topic)
        Else
            Navigate(page)
        End If
    End Sub

    ''' <summary>
    ''' Writes a missing reference page in the manpages folder (cmdlet or topic pages, provider
    ''' pages named "provider-...", WMI class pages named "wmiclass-..."). Returns the page to
    ''' show, or Nothing when none can be made.
    ''' </summary>
    Private Function EnsurePage(ByVal path As String) As String
        If File.Exists(path) Then Return path
        If GlobalVars._manpagesfolder = "" OrElse Not path.EndsWith(".htm", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        If Not String.Equals(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)).TrimEnd("\"c, "/"c), IO.Path.GetFullPath(GlobalVars._manpagesfolder).TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim name As String = IO.Path.GetFileNameWithoutExtension(path)
        If name.StartsWith("wmiclass-", StringComparison.OrdinalIgnoreCase) Then
            Return HelpPageGenerator.CreateWMIHelpFile(name, path)
        End If
        If name.StartsWith("provider-", StringComparison.OrdinalIgnoreCase) Then Return HelpPageGenerator.CreateProviderHelpFile(name.Substring(9), path)
        Return HelpPageGenerator.CreateHelpFile(name, path)
    End Function

    ''' <summary>
    ''' The file path of a local address, or Nothing for other addresses.
    ''' </summary>
    Private Shared Function LocalPath(ByVal url As String) As String
        If url.IndexOf("#"c) > -1 Then url = url.Substring(0, url.IndexOf("#"c))
        Dim u As Uri = Nothing
        If Uri.TryCreate(url, UriKind.Absolute, u) AndAlso u.IsFile Then Return u.LocalPath
        If url.Contains("://") OrElse url.StartsWith("mk:", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return url
    End Function

    Private Sub ShowMessage(ByVal title As String, ByVal text As String)
        If _canRender Then
            _htmlHelpControl.DocumentText = "<html><head><title>" & System.Web.HttpUtility.HtmlEncode(title) & "</title></head><body><h2>" & System.Web.HttpUtility.HtmlEncode(title) & "</h2><p>" & System.Web.HttpUtility.HtmlEncode(text) & "</p></body></html>"
        Else
            TextBoxPlain.Text = title & vbCrLf & vbCrLf & text
            RaiseEvent eNavigated(title)
        End If
    End Sub

    Private Shared Function HtmlToText(ByVal html As String) As String
        Dim s As String = Regex.Replace(html, "<(script|style|head)[^>]*>.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "<(br|/p|/h[1-6]|/tr|/li|/div)[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "<[^>]*>", "")
        s = System.Web.HttpUtility.HtmlDecode(s).Replace(ChrW(160), " ")
        s = Regex.Replace(s, "(\r?\n\s*){3,}", vbCrLf & vbCrLf)
        Return s.Trim
    End Function

    ''' <summary>
    ''' Searches the topic tree and the reference pages for the phrase and shows the result page
    ''' (or the only hit).
    ''' </summary>
    Private Sub Search(ByVal phrase As String)
        phrase = phrase.Trim
        If phrase = "" Then Return
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim hc As New DataTable("HelpContent")
            hc.Columns.Add("Name", GetType(String))
            hc.Columns.Add("Link", GetType(String))
            ' The groups (Cmdlets, About Topics, Providers) hold their topics one level down.
            For Each n As TreeNode In TreeViewTopics.Nodes.Cast(Of TreeNode).SelectMany(Function(g) {g}.Concat(g.Nodes.Cast(Of TreeNode)))
                Dim t As HelpTopic = TryCast(n.Tag, HelpTopic)
                If t IsNot Nothing AndAlso n.Text.ToLower.Contains(phrase.ToLower) Then
                    hc.Rows.Add(n.Text, If(t.Kind = HelpTopicKind.Page, "mk:@MSITStore:" & GlobalVars._mainapp.PSPhelpfilePath & "::/" & t.Name,
                                           Path.Combine(GlobalVars._manpagesfolder, If(t.Kind = HelpTopicKind.Provider, "provider-", "") & t.Name & ".htm")))
                End If
            Next
            Dim result As String = HelpPageGenerator.CreateSearchResult(hc, phrase)
            If result IsNot Nothing Then Navigate(result)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Appearance"

    ''' <summary>
    ''' Shows or hides the parts that belong to the help window only (topic tree and search).
    ''' </summary>
    Public Sub ShowHideItem(ByVal show As Boolean)
        PanelTree.Visible = show
    End Sub

    ''' <summary>
    ''' 1 gives the panels the window colour (for the web tab of the main window); any other
    ''' value the normal control colour.
    ''' </summary>
    Public Sub updateBackcolor(ByVal mode As Integer)
        Dim c As Color = If(mode = 1, SystemColors.Window, SystemColors.Control)
        PanelToolbar.BackColor = c
        PanelTree.BackColor = c
    End Sub

#End Region

#Region "Events"

    Private Sub _htmlHelpControl_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles _htmlHelpControl.Navigating
        Try
            ' Links between reference pages point at pages that may not be written yet.
            If e.Url.IsFile AndAlso Not File.Exists(e.Url.LocalPath) Then
                Dim page As String = EnsurePage(e.Url.LocalPath)
                If page Is Nothing Then
                    e.Cancel = True
                    ShowMessage("No help found", "There is no help for " & IO.Path.GetFileNameWithoutExtension(e.Url.LocalPath) & ".")
                ElseIf Not String.Equals(page, e.Url.LocalPath, StringComparison.OrdinalIgnoreCase) Then
                    e.Cancel = True
                    _htmlHelpControl.Navigate(page)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub _htmlHelpControl_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles _htmlHelpControl.Navigated
        ButtonXBack.Enabled = _htmlHelpControl.CanGoBack
        ButtonXForward.Enabled = _htmlHelpControl.CanGoForward
        RaiseEvent eNavigated(e.Url.ToString)
    End Sub

    Private Sub ButtonXBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonXBack.Click
        If _canRender Then _htmlHelpControl.GoBack()
    End Sub

    Private Sub ButtonXForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonXForward.Click
        If _canRender Then _htmlHelpControl.GoForward()
    End Sub

    Private Sub ButtonXTopMost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonXTopMost.Click
        Dim f As LearningCenter = TryCast(FindForm(), LearningCenter)
        If f IsNot Nothing Then f.ChangeTopMost(Not f.TopMost)
    End Sub

    Private Sub TextBoxXSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxXSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Search(TextBoxXSearch.Text)
        End If
    End Sub

    Private Sub TreeViewTopics_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewTopics.NodeMouseClick
        Dim t As HelpTopic = TryCast(e.Node.Tag, HelpTopic)
        If t Is Nothing Then Return
        Try
            Me.Cursor = Cursors.WaitCursor
            Select Case t.Kind
                Case HelpTopicKind.Page
                    Navigate("", t.Name)
                Case HelpTopicKind.Cmdlet
                    ShowCmdlet(t.Name)
                Case HelpTopicKind.Provider
                    Dim page As String = Path.Combine(GlobalVars._manpagesfolder, "provider-" & t.Name & ".htm")
                    If Not File.Exists(page) Then page = HelpPageGenerator.CreateProviderHelpFile(t.Name, page)
                    If page IsNot Nothing Then Navigate(page)
            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
