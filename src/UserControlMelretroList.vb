' Lists feature items read from XML files in the GetStarted folder, one page per button, with each
' button's Tag naming its file. On load the SQL button is underlined and SQL.xml is shown if it
' exists. Clicking a button underlines only that button and rebuilds the panel through LoadPage.
' Each item is wired so that clicking it opens it and closes any other open item, and its navigate
' request is raised again as this control's navgateClick.
Imports DevComponents.DotNetBar
Imports PSP.PermissionCheck.PermissionChecker
Imports System.IO

Public Class UserControlMelretroList
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised with this control as sender, carrying the url that a feature item reported.
    ''' </summary>
    Public Event navgateClick(ByVal sender As Object, ByVal url As String)

    Private Sub LoadPage(ByVal path As String)
        Try
            Dim tblFeature As DataSet
            Dim rows As DataRowCollection = Nothing
            'list rows must add to here
            tblFeature = CreateUniversalDatabase(
                "feature",
                "imagepath",
                "title",
                "description",
                "links"
            )
            tblFeature.ReadXml(path)
            rows = tblFeature.Tables("feature").Rows

            Me.PanelExFeature.SuspendLayout()
            ' Disposing a child also removes it from the panel, so the loop always disposes index
            ' 0 and ends once the panel is empty, releasing the old items before new ones are
            ' added.
            Do While Me.PanelExFeature.Controls.Count > 0
                Me.PanelExFeature.Controls(0).Dispose()
            Loop
            Me.PanelExFeature.Controls.Clear()

            Dim k As Integer = 0
            For Each row As DataRow In rows
                Dim featureItem As New UserControlFeatureItem()
                ' ToString turns a missing imagepath, title or description (DBNull) into an empty
                ' string, so such a row is listed and does not end the load.
                Dim imagename As String = row("imagepath").ToString
                If imagename <> "" Then
                    featureItem.ImageFile = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.GetStarted), imagename)
                End If
                ' Only the first row starts with state 1 and later rows get 0; for example, three
                ' rows give 1, 0, 0.
                If k = 0 Then
                    featureItem.State = 1
                Else
                    featureItem.State = 0
                End If
                k += 1
                featureItem.Title = row("title").ToString
                featureItem.Description = row("description").ToString
                ' Line breaks from the XML text are stripped so that the links value is one line.
                featureItem.Links = row("links").ToString.Replace(vbCrLf, "")
                featureItem.Dock = DockStyle.Top
                AddHandler featureItem.featureClick, AddressOf Me.featureItem_MouseClick
                AddHandler featureItem.navgateClick, AddressOf Me.featureItem_NavagateClick
                Me.PanelExFeature.Controls.Add(featureItem)
            Next
            ' With every item docked to Top, z-order decides the top-to-bottom order, so this pass
            ' rearranges how the rows stack.
            For Each control As Control In Me.PanelExFeature.Controls
                control.BringToFront()
            Next
            Me.PanelExFeature.ResumeLayout()
            Me.PanelExFeature.Refresh()
        Catch ex As Exception
            ' Layout is resumed even on failure so the panel is not left suspended, though it may
            ' hold only the rows added before the error.
            Me.PanelExFeature.ResumeLayout()
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub featureItem_MouseClick(ByVal sender As Object, ByVal title As String)
        ' Clicking an item that is already open does nothing; otherwise every open item is closed
        ' before the sender is opened.
        If TryCast(sender, UserControlFeatureItem).State <> UserControlFeatureItem.FeatureState.IsOpen Then
            Me.PanelExFeature.SuspendLayout()
            For Each control As Control In Me.PanelExFeature.Controls
                If TryCast(control, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.IsOpen Then
                    TryCast(control, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.NotOpen
                End If
            Next
            TryCast(sender, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.IsOpen
            Me.PanelExFeature.ResumeLayout()
            Me.PanelExFeature.Refresh()
        End If
    End Sub
    Private Sub featureItem_NavagateClick(ByVal sender As Object, ByVal url As String)
        RaiseEvent navgateClick(Me, url)
    End Sub
    Private Sub LabelItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSQL.Click, ButtonItemSharePoint.Click, ButtonItemServerBackup.Click
        ButtonItemSQL.FontUnderline = False
        ButtonItemSharePoint.FontUnderline = False
        ButtonItemServerBackup.FontUnderline = False

        TryCast(sender, ButtonItem).FontUnderline = True

        ' A missing file leaves the previous page shown, even though the underline has already
        ' moved to this button.
        Dim pagefile As String = CStr(TryCast(sender, ButtonItem).Tag)
        Dim findfile As String = Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.GetStarted), pagefile)
        If File.Exists(findfile) Then
            LoadPage(findfile)
        End If
    End Sub

    Private Sub UserControlList_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            ButtonItemSQL.FontUnderline = True
            ' On startup the SQL page is the default; if SQL.xml is absent the panel keeps its
            ' designer contents.
            Dim mainpage As String = Path.Combine(CStr(cGetFolder.GetAppFolder(FolderType.GetStarted)), "SQL.xml")
            If System.IO.File.Exists(mainpage) Then
                LoadPage(mainpage)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
End Class
