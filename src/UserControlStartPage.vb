' Builds a start page with three parts: a list of recently opened documents, a set of news-feed
' toggles that each open a tab, and task buttons. Clicks are passed to the host as events:
' TaskEvent carries a fixed task name, RecentEvent carries a stored document path, and
' navgateClick forwards link clicks from the child help and news controls. InitRecents reads the
' recents XML into the shared CommonTools.recents table only for the length of the call. InitNews
' and SaveNews load and save the same news XML file. The feed Tag value ties each checkbox item to
' its tab and to its news control.
Imports DevComponents.DotNetBar

Public Class UserControlStartPage
    Public Event navgateClick(ByVal sender As System.Object, ByVal url As String)
    Public Event TaskEvent(ByVal task As String)
    Public Event RecentEvent(ByVal docpath As String)

    Dim PSPhelpfilePath As String = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Help), "psphelp.chm")
    ''' <summary>
    ''' Feed list file. InitNews reads it and SaveNews overwrites it, using the same four columns.
    ''' </summary>
    Dim _newsrssfile As String = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "newsrss.xml")

    Private Sub UserControlStartPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The start page always opens on the Get Started tab, whatever tab was selected in the
        ' designer.
        Me.TabControlStart.SelectedTab = Me.TabItemGetStarted

    End Sub

    Private Sub ButtonItemNewPS1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNewPS1.Click
        RaiseEvent TaskEvent("NewPS1")
    End Sub
    Private Sub ButtonItemNewPSM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemNewPSM.Click
        RaiseEvent TaskEvent("NewPSM")
    End Sub

    ''' <summary>
    ''' Wired by hand in InitRecents, not through Handles. The late-bound Tag is the full path
    ''' stored for the button, or the embedded-script string kept as it is.
    ''' </summary>
    Private Sub ButDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent RecentEvent(sender.tag)
    End Sub

    Public Sub tabStripStyle(ByVal eTabStripStyle As eTabStripStyle)
        Me.TabControlStart.Style = eTabStripStyle
    End Sub

    ''' <summary>
    ''' Rebuilds the recent-documents panel from an XML file. Each distinct path becomes one
    ''' clickable button, and any error is logged instead of being thrown.
    ''' </summary>
    Public Sub InitRecents(ByVal _recentsfile As String)
        Try
            Dim list As Generic.Dictionary(Of String, Boolean)
            Dim fileName As String
            Dim oRow As DataRow
            Dim rows As DataRowCollection = Nothing

            ' A fresh table replaces any shared one. Only the path column is read here, and the
            ' Finally block clears the shared reference again after the call.
            CommonTools.recents = CommonTools.CreateUniversalDatabase("recents", New String() {"path", "lock"})

            If System.IO.File.Exists(_recentsfile) = True Then
                CommonTools.recents.ReadXml(_recentsfile)
                rows = CommonTools.recents.Tables("recents").Rows
            End If


            list = New Generic.Dictionary(Of String, Boolean)
            ' With no recents file, the sub exits before clearing, so the panel keeps its current
            ' buttons. The Finally block still runs.
            If rows Is Nothing Then Exit Sub
            Me.ItemPanelRecent.Items.Clear()
            For Each oRow In rows
                Dim item As ButtonItem
                fileName = oRow("path")
                ' Duplicate paths are skipped, so only the first occurrence places a button. For
                ' example, rows a, b, a produce buttons a and b in that order.
                If Not list.ContainsKey(fileName) Then
                    item = New ButtonItem
                    AddHandler item.Click, AddressOf ButDoc_Click
                    list.Add(fileName, True)


                    ' Embedded-script entries get a button without any file-existence check. Other
                    ' paths get one only if the file exists, so missing files are dropped from the
                    ' panel without notice.
                    If fileName.Contains("EmbedScript\.EMS.\") = True Then
                        item.Tag = fileName
                        ' A literal backslash-n sequence gets an extra backslash. Ampersands are
                        ' doubled so they show as text and are not taken as access-key markers.
                        item.Text = System.IO.Path.GetFileName(fileName).Trim.Replace("\n", "\\n").Replace("&", "&&")
                        ' The tooltip is the fourth part after splitting on the marker text, so
                        ' the stored string must contain the marker at least three times.
                        item.Tooltip = fileName.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)(3).Replace("\n", "\\n").Replace("&", "&&")

                        item.ButtonStyle = eButtonStyle.ImageAndText
                        item.Cursor = Cursors.Hand
                        item.ForeColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(86, Byte), Integer))
                        item.HotFontUnderline = True
                        item.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
                        item.HotTrackingStyle = eHotTrackingStyle.Image
                        Me.ItemPanelRecent.Items.Add(item)
                    ElseIf System.IO.File.Exists(If(System.IO.Path.GetFileName(fileName) = fileName, System.IO.Path.Combine(CommonTools.public_appfolder, fileName), fileName)) = True Then
                        ' The existence check above tests a bare file name joined to the public
                        ' app folder. The same join is applied here, so the Tag holds the full
                        ' path.
                        If System.IO.Path.GetFileName(fileName) = fileName Then
                            ' A bare stored name such as "x.ps1" becomes the public app folder
                            ' path joined with "x.ps1". This matches the path whose existence was
                            ' just confirmed.
                            fileName = System.IO.Path.Combine(CommonTools.public_appfolder, fileName)
                        End If

                        item.Tag = fileName
                        item.Text = System.IO.Path.GetFileName(fileName).Replace("\n", "\\n").Replace("&", "&&")
                        item.Tooltip = fileName.Replace("\n", "\\n").Replace("&", "&&")
                        item.ButtonStyle = eButtonStyle.ImageAndText
                        item.Cursor = Cursors.Hand
                        item.ForeColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(86, Byte), Integer))
                        item.HotFontUnderline = True
                        item.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
                        item.HotTrackingStyle = eHotTrackingStyle.Image
                        Me.ItemPanelRecent.Items.Add(item)
                    End If
                End If

            Next

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        Finally
            CommonTools.recents = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Tabs are matched to checkbox items by Tag (the feed links). An existing tab is shown,
    ''' refreshed and selected when its item is checked, and hidden when unchecked. A tab is only
    ''' built when no tab yet carries this Tag.
    ''' </summary>
    Private Sub CheckBoxItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            For Each existingTab As DevComponents.DotNetBar.TabItem In Me.TabControlStart.Tabs
                If sender.Tag.ToString = existingTab.Tag Then
                    If TryCast(sender, DevComponents.DotNetBar.CheckBoxItem).Checked = True Then
                        Me.TabControlStart.SelectedTab = existingTab
                        ' Assumes the news control is the panel's first child, as added further
                        ' down when the tab is built.
                        TryCast(existingTab.AttachedControl.Controls.Item(0), UserControlNews).RefreshNews()
                        existingTab.Visible = True
                    Else
                        existingTab.Visible = False
                    End If
                    ' The matching tab was handled, so the new-tab path below must not run.
                    Exit Sub
                End If
            Next

            Dim tabItem As New DevComponents.DotNetBar.TabItem
            Dim tabPanel As New DevComponents.DotNetBar.TabControlPanel()
            Dim myControl As New UserControlNews
            ' Layout is suspended while the tab and panel are put together and resumed once the
            ' tab has been added and selected.
            Me.TabControlStart.SuspendLayout()


            tabItem.AttachedControl = tabPanel
            tabItem.Text = sender.Text
            tabItem.Tag = sender.Tag
            tabPanel.Controls.Add(myControl)
            tabPanel.Dock = System.Windows.Forms.DockStyle.Fill
            tabPanel.Location = New System.Drawing.Point(0, 0)
            tabPanel.Padding = New System.Windows.Forms.Padding(1)
            tabPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
            tabPanel.Style.BackColor2.Color = System.Drawing.Color.White
            tabPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
            tabPanel.Style.BorderColor.Color = System.Drawing.Color.White
            tabPanel.TabItem = tabItem


            myControl.BackColor = System.Drawing.Color.Transparent
            myControl.Dock = System.Windows.Forms.DockStyle.Fill

            ' The feed links are handed to the news control before its first refresh.
            myControl.Links = tabItem.Tag
            ' Link clicks inside the feed are sent out through this control's own navgateClick
            ' event.
            AddHandler myControl.navgateClick, AddressOf UserControlNews_navgateClick
            myControl.RefreshNews()
            Me.Refresh()

            Me.TabControlStart.Tabs.Add(tabItem)
            Me.TabControlStart.SelectedTab = tabItem
            Me.TabControlStart.ResumeLayout()
            Me.TabControlStart.RecalcLayout()

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the news panel with one checkbox per stored feed. Items are appended to whatever the
    ''' panel already holds.
    ''' </summary>
    Public Sub InitNews()
        Try
            Dim dbNews
            Dim oRow As DataRow
            Dim rows As DataRowCollection = Nothing

            dbNews = CommonTools.CreateUniversalDatabase("news", New String() {"title", "feed", "load", "category"})

            If System.IO.File.Exists(_newsrssfile) = True Then
                dbNews.ReadXml(_newsrssfile)
                rows = dbNews.Tables("news").Rows
            End If

            For Each oRow In rows
                ' Rows whose title contains this fixed text get no item.
                If Not oRow("title").ToString.Contains("PowerShell.com") Then
                    Dim item As New DevComponents.DotNetBar.CheckBoxItem
                    item.Checked = CBool(oRow("load"))
                    item.Tag = oRow("feed")
                    item.Text = oRow("title")
                    item.Category = CStr(oRow("category"))
                    ' Every item starts unchecked, whatever the stored load flag, so no feed tab
                    ' opens at startup.
                    item.Checked = False
                    AddHandler item.Click, AddressOf CheckBoxItem_Click
                    Me.ItemPanelNews.Items.Add(item)
                End If
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the panel's current checkbox items back to the news file in the layout InitNews
    ''' reads. Category is kept so that "Default" feeds stay protected from deletion after a reload.
    ''' </summary>
    Public Sub SaveNews()
        Dim db
        Dim dr As DataRow

        Try
            db = CommonTools.CreateUniversalDatabase("news", New String() {"title", "feed", "load", "category"})

            For Each dn As BaseItem In Me.ItemPanelNews.Items
                ' Only checkbox items are saved, so other item kinds in the panel are not written.
                If TypeOf dn Is DevComponents.DotNetBar.CheckBoxItem Then
                    dr = db.Tables("news").NewRow
                    dr("title") = dn.Text
                    dr("feed") = dn.Tag
                    dr("load") = TryCast(dn, DevComponents.DotNetBar.CheckBoxItem).Checked
                    dr("category") = dn.Category
                    db.Tables("news").Rows.Add(dr)
                End If

            Next
            ' The whole file is replaced, so feeds removed from the panel disappear from it.
            db.WriteXml(_newsrssfile)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf Me.ItemPanelNews.SelectedItems(0) Is DevComponents.DotNetBar.CheckBoxItem Then
            Me.ItemPanelNews.Items.Remove(Me.ItemPanelNews.SelectedItems(0))
        End If
    End Sub

    Private Sub UserControlHelpList1_navgateClick(ByVal sender As Object, ByVal url As String) Handles UserControlHelpList1.navgateClick
        RaiseEvent navgateClick(sender, url)
    End Sub
    Private Sub UserControlNews_navgateClick(ByVal sender As Object, ByVal url As String)
        RaiseEvent navgateClick(sender, url)
    End Sub
    ''' <summary>
    ''' Item chosen by the last right-click. It stays Nothing for protected "Default" feeds and
    ''' empty spots, so Delete then does nothing.
    ''' </summary>
    Dim selectobj As BaseItem
    Private Sub ItemPanelNews_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ItemPanelNews.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The hit test finds the item under the cursor, because a right-click does not select
            ' it.
            Dim myitem As BaseItem = Me.ItemPanelNews.HitTest(e.X, e.Y)

            If TypeOf myitem Is DevComponents.DotNetBar.CheckBoxItem Then
                ' Feeds in the "Default" category cannot be deleted, so the menu entry is disabled
                ' for them.
                If myitem.Category = "Default" Then
                    selectobj = Nothing
                    Me.DeleteToolStripMenuItem.Enabled = False
                Else
                    selectobj = myitem
                    Me.DeleteToolStripMenuItem.Enabled = True
                End If
            Else
                selectobj = Nothing
                Me.DeleteToolStripMenuItem.Enabled = False
            End If
            ' The menu opens on every right-click, so Add is always available.
            Me.ContextMenuStrip1.Show(Me.ItemPanelNews, e.Location)
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If selectobj IsNot Nothing Then
            ' Removes the tab for the selected feed, if one was ever opened, before removing the
            ' item itself.
            For Each tab As DevComponents.DotNetBar.TabItem In Me.TabControlStart.Tabs
                If selectobj.Tag.ToString = tab.Tag Then
                    Me.TabControlStart.Tabs.Remove(tab)
                    ' The loop stops right after Remove so that it never keeps enumerating the
                    ' collection it just changed.
                    Exit For
                End If
            Next
            Me.ItemPanelNews.Items.Remove(selectobj)
        End If
    End Sub

    ''' <summary>
    ''' A confirmed dialog adds an unchecked feed item. Its tab is only built on the first click.
    ''' </summary>
    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Dim props As New FormNews()
        If props.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim item As New DevComponents.DotNetBar.CheckBoxItem
            item.Checked = False
            item.Tag = props.Links
            item.Text = props.Title
            ' An empty category keeps user-added feeds deletable, unlike "Default" feeds.
            item.Category = ""
            AddHandler item.Click, AddressOf CheckBoxItem_Click
            Me.ItemPanelNews.Items.Add(item)
        End If

    End Sub

    Private Sub TabControlStart_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabControlStart.SelectedTabChanged
        Try
            ' Only the tab named TabItemWeb shows the close button. Every other tab hides it.
            If e.NewTab.Name = "TabItemWeb" Then
                Me.TabControlStart.CloseButtonVisible = True
            Else
                Me.TabControlStart.CloseButtonVisible = False
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemAdd.Click
        ' The panel's Add button uses the same path as the context-menu entry.
        AddToolStripMenuItem_Click(sender, e)

    End Sub

End Class
