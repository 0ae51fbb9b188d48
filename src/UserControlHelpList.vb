' Builds a help list from XML feature files and lets the user open one feature at a time. LoadPage
' reads a file's "feature" rows into a dataset, then replaces the panel's contents with one
' feature item per row, with only the first item open. Clicking a closed item closes the open one
' and opens the clicked one. Link clicks from items are re-raised as this control's navgateClick
' event. Two buttons each name an XML file in their Tag, and the Welcome file is loaded when the
' control first loads.
Imports DevComponents.DotNetBar
Imports PSP.PermissionCheck

Public Class UserControlHelpList

    Public Event navgateClick(ByVal sender As Object, ByVal url As String)
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub LoadPage(ByVal path As String)
        Try

            Dim resultList As DataRowCollection = Nothing
            ' The dataset is built with these table and column names so ReadXml can fill the
            ' "feature" table, whose rows drive the item list below.
            Dim UniversalDatabase As DataSet = PermissionChecker.CreateUniversalDatabase("feature", "imagepath", "title", "description", "links")
            UniversalDatabase.ReadXml(path)
            resultList = UniversalDatabase.Tables("feature").Rows

            PanelExFeature.SuspendLayout()
            ' Copying the controls out first lets them be disposed after Clear without changing
            ' the collection while it is being looped over; an empty panel gives an empty array.
            Dim oldItems(PanelExFeature.Controls.Count - 1) As Control
            PanelExFeature.Controls.CopyTo(oldItems, 0)
            PanelExFeature.Controls.Clear()
            For Each oldItem As Control In oldItems
                oldItem.Dispose()
            Next

            ' Counts rows so that only the first row's item starts open, e.g. th is 0 for row one
            ' and 1 or more after.
            Dim th As Integer = 0
            Dim featureItem As UserControlFeatureItem
            Dim appPath As String
            For Each _tRow As DataRow In resultList
                featureItem = New UserControlFeatureItem()
                appPath = _tRow("imagepath").ToString
                ' An empty imagepath leaves the item without an image file.
                If appPath <> "" Then

                    featureItem.ImageFile = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.GetStarted), appPath)
                End If

                If th = 0 Then
                    featureItem.State = UserControlFeatureItem.FeatureState.IsOpen
                Else
                    featureItem.State = UserControlFeatureItem.FeatureState.NotOpen
                End If
                th = th + 1

                featureItem.Title = _tRow("title").ToString
                featureItem.Description = _tRow("description").ToString
                ' Line breaks are removed from the links text before it is handed to the item.
                featureItem.Links = _tRow("links").ToString.Replace(vbCrLf, "")
                featureItem.Dock = DockStyle.Top
                AddHandler featureItem.featureClick, AddressOf Me.featureItem_MouseClick
                AddHandler featureItem.navgateClick, AddressOf Me.featureItem_NavagateClick
                PanelExFeature.Controls.Add(featureItem)

            Next

            ' Calling BringToFront on each item changes the z-order, which sets the stacking order
            ' of the Top-docked items.
            For Each ctl As Control In PanelExFeature.Controls
                ctl.BringToFront()
            Next

            PanelExFeature.ResumeLayout()
            PanelExFeature.Refresh()
        Catch ex As Exception
            ' Failures are logged with message, source and stack trace instead of being thrown to
            ' the caller.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    Private Sub featureItem_MouseClick(ByVal sender As Object, ByVal title As String)
        ' Clicking the already open item changes nothing.
        If TryCast(sender, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.IsOpen Then
            Return
        End If
        PanelExFeature.SuspendLayout()

        ' LoadPage adds only feature items to this panel, so every open one is closed here,
        ' leaving at most one open after the sender opens.
        For Each ctl As Control In PanelExFeature.Controls
            If TryCast(ctl, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.IsOpen Then
                TryCast(ctl, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.NotOpen
            End If
        Next

        TryCast(sender, UserControlFeatureItem).State = UserControlFeatureItem.FeatureState.IsOpen

        PanelExFeature.ResumeLayout()
        PanelExFeature.Refresh()
    End Sub

    Private Sub featureItem_NavagateClick(ByVal sender As Object, ByVal url As String)
        ' Re-raised with Me as sender, so listeners get this control rather than the inner item.
        RaiseEvent navgateClick(Me, url)
    End Sub

    Private Sub LabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemLearn.Click, ButtonItemWelcome.Click

        ' Both underlines are cleared so that only the clicked button stays marked.
        ButtonItemLearn.FontUnderline = False
        ButtonItemWelcome.FontUnderline = False

        TryCast(sender, ButtonItem).FontUnderline = True
        ' Tag holds a file name relative to the GetStarted folder.
        Dim Xmlfile As String = TryCast(sender, ButtonItem).Tag
        Dim appPath As String = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.GetStarted), Xmlfile)
        ' When the file is missing, the current list stays as it is.
        If IO.File.Exists(appPath) Then
            LoadPage(appPath)
        End If
    End Sub

    Private Sub UserControlHelpList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The Welcome button starts underlined to match the page shown on load.
            ButtonItemWelcome.FontUnderline = True
            Dim appPath As String = System.IO.Path.Combine(cGetFolder.GetAppFolder(PermissionChecker.FolderType.GetStarted), "Welcome.xml")
            If IO.File.Exists(appPath) Then
                LoadPage(appPath)

            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub
End Class
