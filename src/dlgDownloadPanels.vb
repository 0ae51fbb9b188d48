Imports System.IO
Imports System.Net
Imports System.Xml

''' <summary>
''' Wizard dialog that downloads a catalogue XML from UrlAddress, fills ListView1 with one row per
''' catalogue entry, and reports the selected row to the caller through the dialog result. The proxy
''' fields are filled on Load and read by every download.
''' </summary>
Public Class dlgDownloadPanels
    Dim lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Base address of the catalogue. Unless it already ends in ".xml", the Next handler appends
    ''' "directory.xml" to it.
    ''' </summary>
    Dim UrlAddress As String = "https://www.solutionsets.example/SolutionSets"
    ''' <summary>
    ''' Proxy settings cached from user settings by InitProxySettings. DownloadHTML reads them on
    ''' every request.
    ''' </summary>
    Dim _isProxyServer As Boolean = False
    Dim _proxyServer As String = ""
    Dim _proxyPort As String = ""
    Dim _proxyUser As String = ""
    Dim _proxyPassword As String = ""

    'Constructor
    Public Sub New()
        InitializeComponent()

        'Create an instance of the ListView column sorter and assign it to 
        ' the ListView control.
        lvwColumnSorter = New ListViewColumnSorter()
        ' The sorter must be attached before any ColumnClick, because the click handler reads and
        ' changes its SortColumn and Order.
        Me.ListView1.ListViewItemSorter = lvwColumnSorter
    End Sub


    Private Sub AddURL(ByVal url As String)
        If url.ToLower.EndsWith("/directory.xml") Then
            url = url.Substring(0, url.Length - "/directory.xml".Length)
        End If
    End Sub

    Private Sub DownloadPanels_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading the proxy settings here means they are ready before the first page's Next button
        ' can start a download.
        InitProxySettings()
    End Sub

    Private Sub InitProxySettings()
        _isProxyServer = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.IsProxyServer)
        _proxyServer = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyServer)
        _proxyPort = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPort)
        ' WebProxy takes a single "host:port" string, so a server of "proxy" with port "8080"
        ' becomes "proxy:8080". An empty port leaves the server value unchanged.
        If _proxyPort <> "" Then
            _proxyServer = _proxyServer & ":" & _proxyPort
        End If
        _proxyUser = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyUser)
        _proxyPassword = ClassEncrypt.Decrypt(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPassword))
    End Sub


    ''' <summary>
    ''' Returns the whole response body as text. The timeout is in milliseconds, so the caller's
    ''' 1500 allows 1.5 seconds. Network, timeout and HTTP errors are not caught here; they reach
    ''' the caller, which reports them and cancels the page change.
    ''' </summary>
    Private Function DownloadHTML(ByVal url As String, ByVal timeout As Integer) As String
        Dim result As String = ""
        Dim webRequestBuilder As WebRequest
        webRequestBuilder = WebRequest.Create(url)
        webRequestBuilder.Timeout = timeout
        ' User Proxy if necessary
        If _isProxyServer Then
            Dim _wProxy As WebProxy = New WebProxy(_proxyServer)

            ' With no proxy user name, the request authenticates with the current Windows
            ' account's default credentials. Otherwise it uses the stored user name with the
            ' decrypted password.
            If _proxyUser = "" Then
                _wProxy.Credentials = Nothing
                _wProxy.UseDefaultCredentials = True
            Else
                _wProxy.UseDefaultCredentials = False
                _wProxy.Credentials = New System.Net.NetworkCredential(_proxyUser, _proxyPassword)
            End If
            webRequestBuilder.Proxy = _wProxy
        End If

        ' Disposing the response closes its stream, and the reader is disposed inside it, so every
        ' connection is released even if ReadToEnd throws.
        Using response As WebResponse = webRequestBuilder.GetResponse()
            Dim resStream As Stream = response.GetResponseStream()
            Using reader As StreamReader = New StreamReader(resStream)
                result = reader.ReadToEnd()
            End Using
        End Using

        Return result
    End Function

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' When the selection is cleared, the count is zero and the labels keep the previous item's
        ' values. SubItems 2, 3 and 4 hold version, modified and created, matching the column
        ' order used when entries are built.
        If ListView1.SelectedItems.Count > 0 Then
            ' Auto lets the wizard decide whether the Finish button is enabled, now that an item
            ' is selected.
            WizardPage4.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.Auto
            LabelName.Text = ListView1.SelectedItems(0).Text.ToString
            LabelVersion.Text = ListView1.SelectedItems(0).SubItems(2).Text.ToString
            LabelModified.Text = ListView1.SelectedItems(0).SubItems(3).Text.ToString
            LabelCreated.Text = ListView1.SelectedItems(0).SubItems(4).Text.ToString
            LabelDescription.Text = ListView1.SelectedItems(0).ToolTipText
        End If
    End Sub

    ''' <summary>
    ''' Clicking the column already sorted flips its direction. Clicking a different column starts
    ''' that column ascending. The sort runs each time.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending Then
                lvwColumnSorter.Order = Windows.Forms.SortOrder.Descending
            Else
                lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()
    End Sub

    Private Sub IntroductionPage1_BeforeDisplay(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    'Show Next
    Private Sub WizardPage3_NextButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardPage3.NextButtonClick
        ' Setting e.Cancel anywhere below keeps the wizard on the current page. If the address is
        ' blank, nothing is downloaded and the page advances.
        Dim oldURL As String = ""       'Keep track of last URL to know if we need to re-request it
        Dim xml As String = ""

        If UrlAddress.Trim <> "" Then
            'See if we already have it
            If oldURL = UrlAddress AndAlso ListView1.Enabled Then
                Exit Sub
            End If

            'Can we make this URL into an appropriate XML file name?
            Dim url As String = UrlAddress
            ' Path.Combine joins with a backslash, so the slashes are normalised afterwards. For
            ' example, ".../SolutionSets" becomes ".../SolutionSets/directory.xml".
            If Not url.ToLower().EndsWith(".xml") Then
                url = Path.Combine(url, "directory.xml")
                url = url.Replace("\", "/")
            End If

            'Download the XML
            Try
                xml = DownloadHTML(url, 1500)
            Catch exc As System.Exception
                e.Cancel = True
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Unable to download anything: " & exc.Message & "." & _
                                 vbNewLine & vbNewLine & _
                                 "You may be experiencing Internet connection issues or need to configure a Proxy." & vbNewLine & _
                                 "See User Settings in PowerShellPlus Options to configure a Proxy.", "Download Solution Sets", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End Try

            If xml = "" Then
                e.Cancel = True
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Unable to download anything." & _
                                 vbNewLine & vbNewLine & _
                                  "You may be experiencing Internet connection issues or need to configure a Proxy." & vbNewLine & _
                                 "See User Settings in PowerShellPlus Options to configure a Proxy.", "Download Solution Sets", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            'Load the XML
            Dim xDoc As New XmlDocument
            ' With no resolver, loading never fetches DTDs or external entities that the
            ' downloaded document refers to.
            xDoc.XmlResolver = Nothing
            Try
                xDoc.LoadXml(xml)
            Catch exc As System.Exception
                e.Cancel = True
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Received malformed XML: " & exc.Message & ".", "Download Solution Sets", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            'Process the XML
            If xDoc.GetElementsByTagName("TreeView").Count > 0 Then
                'QuickClick Libary: Treeview XML
                AddURL(url)

                ' A document containing a TreeView element becomes one placeholder row. Its five
                ' cells mirror the name, author, version, modified and created layout of directory
                ' entries.
                With ListView1
                    .BeginUpdate()
                    .Items.Clear()
                    Dim lvi As ListViewItem = .Items.Add("QuickClick Library")
                    lvi.ToolTipText = ""
                    lvi.SubItems.Add("Unknown")
                    lvi.SubItems.AddRange(New String() {"", "", ""})
                    ' The tag starts with a kind number followed by a tab: 1 carries the entire
                    ' downloaded XML, and 2 carries the name, URL and link of a directory entry.
                    lvi.Tag = 1 & ControlChars.Tab & xml
                    .Enabled = True
                    .EndUpdate()
                    .Refresh()
                End With

            ElseIf xDoc.GetElementsByTagName("Directory").Count > 0 Then
                AddURL(url)
                With ListView1
                    .BeginUpdate()
                    .Items.Clear()

                    'ensure skipping over bad xml nodes
                    For Each n As XmlNode In xDoc.GetElementsByTagName("Entry")
                        ' Each Entry is parsed inside its own Try. A missing child element throws
                        ' on InnerText, and so does an unparsable date. Either way validNode is
                        ' cleared and only that entry is skipped, not the whole list.
                        Dim validNode As Boolean = True
                        Dim name As String = ""
                        Dim author As String = ""
                        Dim description As String = ""
                        Dim url2 As String = ""
                        Dim link2 As String = ""
                        Dim version2 As String = ""
                        Dim modified2 As String = ""
                        Dim created2 As String = ""

                        Try
                            name = n("Name").InnerText
                            author = n("Author").InnerText
                            description = n("Description").InnerText
                            url2 = n("URL").InnerText
                            link2 = n("Link").InnerText
                            version2 = n("Version").InnerText
                            ' The "T" between date and time is replaced with a space before
                            ' parsing. The result is reformatted as month/day/year with a 12-hour
                            ' clock and AM/PM.
                            modified2 = n("Modified").InnerText.Replace("T", " ")
                            Dim dMod As DateTime = DateTime.Parse(modified2)
                            modified2 = dMod.ToString("MM/dd/yyyy hh:mm tt")
                            created2 = n("Created").InnerText.Replace("T", " ")
                            Dim dCrt As DateTime = DateTime.Parse(created2)
                            created2 = dCrt.ToString("MM/dd/yyyy hh:mm tt")
                            ' Relative URLs are resolved against the folder of the catalogue file.
                            ' For example, "set.zip" with url ".../SolutionSets/directory.xml"
                            ' gives ".../SolutionSets/set.zip".
                            If Not url2.ToLower().StartsWith("http://") AndAlso Not url2.ToLower().StartsWith("https://") Then
                                url2 = url.Substring(0, url.LastIndexOfAny("\/".ToCharArray()) + 1) & url2
                            End If
                        Catch exc As System.Exception
                            validNode = False
                        End Try

                        Try
                            If validNode Then
                                'add the entry
                                Dim lvi As New ListViewItem(New String() {name, author, version2, modified2, created2}, -1)
                                lvi.ToolTipText = description
                                lvi.Tag = 2 & ControlChars.Tab & name & ControlChars.Tab & url2 & ControlChars.Tab & link2
                                ' A state image index of 0 shows the first image of the list's
                                ' state image list, if one is set.
                                lvi.StateImageIndex = 0
                                Me.ListView1.Items.AddRange(New ListViewItem() {lvi})
                            End If
                        Catch exc As System.Exception
                        End Try
                    Next

                    ' Columns are sized to their content first. Then the version and created
                    ' columns are hidden by zero width, but their values stay in the sub-items the
                    ' selection labels read.
                    .AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                    .EndUpdate()
                    .Columns(2).Width = 0
                    .Columns(4).Width = 0
                    .Enabled = True
                    .Refresh()

                End With

                ' Enabled outright for a directory listing, even if every entry was skipped and
                ' the list is empty.
                WizardPage4.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.[True]

                ' Selecting the first row raises SelectedIndexChanged, which fills the detail
                ' labels without a click.
                If Me.ListView1.Items.Count > 0 Then
                    Me.ListView1.Items(0).Selected = True
                    Me.ListView1.Items(0).Focused = True
                End If

            Else
                ' A document with neither a TreeView nor a Directory element is rejected, and the
                ' wizard stays on this page.
                e.Cancel = True
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Received malformed XML.", "Download Solution Sets", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If

        End If
    End Sub

    'Finish wizard
    Private Sub WizardPage4_FinishButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardPage4.FinishButtonClick, Wizard2.FinishButtonClick
        ' Both the page and the wizard Finish events end here. The form is hidden rather than
        ' disposed, so the caller can still read ListView1's selection after the dialog returns.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    'Cancel wizard
    Private Sub WizardPage4_CancelButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardPage4.CancelButtonClick
        ' Cancel gives the caller a Cancel result and hides the form the same way Finish does.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
