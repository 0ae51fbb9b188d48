' Recursively walks a chosen folder and collects the full paths of every .ps1 file into c, showing
' the running count, depth and relative path as it goes. The crawl runs on the UI thread and calls
' Application.DoEvents so a Button2 click can set cancelled, which each SearchFolder call checks.
' After the crawl, the user confirms the file count, and the dialog then closes with OK, leaving
' the paths in c. Button2 stops a running crawl, or closes the dialog when no crawl is running.
Imports DevComponents.DotNetBar

Friend Class dlgFindFiles
    Friend c As Collection
    Private filecount As Integer
    Private cancelled As Boolean
    Private crawling As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A new collection per run means a retry after cancelling starts from an empty list.
        c = New Collection
        filecount = 0
        cancelled = False

        OK_Button.Enabled = False
        TextBox1.Enabled = False
        Button1.Enabled = False
        LabelFiles.Text = 0
        LabelDepth.Text = 0
        LabelPath.Text = ""
        DoCrawl()

        LabelDepth.Text = 0
        LabelPath.Text = ""

        If cancelled Then
            LabelFiles.Text = 0
            LabelDepth.Text = 0
            LabelPath.Text = ""
            ' Resetting the result to None keeps the dialog open, so the user can pick another
            ' folder or run again.
            DialogResult = Windows.Forms.DialogResult.None
            OK_Button.Enabled = True
            TextBox1.Enabled = True
            Button1.Enabled = True
            Exit Sub
        End If

        ' LabelFiles.Text holds the final count as text, because the crawl writes filecount into
        ' it.
        If MessageBoxEx.Show(LabelFiles.Text + " files found. Are you sure you want to continue creating a new solution set?", "Complete Import from Folder Structure", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
            LabelFiles.Text = 0
            LabelDepth.Text = 0
            LabelPath.Text = ""
            DialogResult = Windows.Forms.DialogResult.None
            OK_Button.Enabled = True
            TextBox1.Enabled = True
            Button1.Enabled = True
            cancelled = True
        Else
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim r As DialogResult
        With FolderBrowserDialog1
            .Description = "Select Folder To Begin Crawl"
            .SelectedPath = TextBox1.Text
            .ShowNewFolderButton = False
            r = .ShowDialog
            If r <> DialogResult.Cancel Then
                If IO.Directory.Exists(.SelectedPath) Then
                    TextBox1.Text = .SelectedPath
                End If
            End If
        End With
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        OK_Button.Enabled = False
        If TextBox1.Text Is Nothing Then Exit Sub
        If TextBox1.Text.Trim = "" Then Exit Sub
        ' A bare drive specifier such as "C:" leaves OK disabled, even if the drive exists.
        If TextBox1.Text.EndsWith(":") Then Exit Sub

        OK_Button.Enabled = IO.Directory.Exists(TextBox1.Text)
    End Sub

    Private Sub DoCrawl()
        crawling = True
        Dim path As String = TextBox1.Text
        Button2.Focus()
        SearchFolder(path, 1)
        crawling = False
    End Sub

    Private Sub SearchFolder(ByVal [path] As String, ByVal d As Integer)
        ' Pumping messages here lets a Button2 click run mid-recursion; its cancelled flag is seen
        ' on the next check.
        Application.DoEvents()
        If cancelled Then Exit Sub
        LabelDepth.Text = d
        LabelDepth.Refresh()
        ' The root text is cut off the front, so root "C:\S" and path "C:\S\a" show "..\a".
        LabelPath.Text = ".." + Path.Substring(TextBox1.Text.Length)
        LabelPath.Refresh()

        Dim dir As String
        Try
            For Each dir In IO.Directory.GetFiles([path], "*.ps1")
                ' The wildcard can also match longer extensions such as .ps1xml, so this
                ' case-insensitive check keeps only names ending exactly in .ps1.
                If dir.ToLower.EndsWith(".ps1") Then
                    Application.DoEvents()
                    If cancelled Then Exit Sub
                    c.Add(dir)
                    filecount += 1
                    LabelFiles.Text = filecount
                    LabelFiles.Refresh()
                End If
            Next
        Catch ex As Exception
            ' On a failure, such as denied access, the error is logged and that folder's files are
            ' skipped, but its subfolders are still searched.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Try
            For Each dir In IO.Directory.GetDirectories([path])
                ' The root has depth 1, and each level down adds one.
                SearchFolder(dir, d + 1)
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub FindFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting the text raises TextChanged, which enables OK only if the Documents folder
        ' exists.
        TextBox1.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If crawling Then
            cancelled = True
            OK_Button.Enabled = True
            TextBox1.Enabled = True
            Button1.Enabled = True
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub
End Class
