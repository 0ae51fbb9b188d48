''' <summary>
''' Lets the user decide how a submitted source file should reach a destination path: overwrite the
''' destination, leave it untouched, or copy the source under a new numbered name beside it.
''' Setupdialog must run first. It stores both paths, fills the labels of the three choice panels,
''' and works out a free numbered file name. Each panel's onUserSelect handler then acts on those
''' stored paths and sets DialogResult to close the dialog.
''' </summary>
Public Class dlgFileOption

  Dim _srcfile As String = ""
  Dim _destfile As String = ""
  ''' <summary>
  ''' Full path of the keep-both target, worked out by Setupdialog; it stays empty until that method
  ''' succeeds.
  ''' </summary>
  Dim _Newfilename As String = ""

  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Public Sub Setupdialog(ByVal srcfile As String, ByVal destfile As String, ByVal nodepath As String)
    Try

      _srcfile = srcfile
      _destfile = destfile

      Dim srcfileInfo As New IO.FileInfo(_srcfile)
      Dim destfileInfo As New IO.FileInfo(_destfile)

      Dim Info As String = ""


      Me.UserControlFileButtonCopyReplace.LabelXTitle.Text = "Copy and Replace"
      Me.UserControlFileButtonCopyReplace.LabelXDescription.Text = "Replace the file in the destination folder with the script you are submitting:"
      ' The name shown is the destination's, but the size is the source file's length in bytes.
      Me.UserControlFileButtonCopyReplace.LabelXDetail.Text = "Filename : " & destfileInfo.Name _
                                                                                        & vbCrLf & "Node : " & nodepath _
                                                                                        & vbCrLf & "Size : " & srcfileInfo.Length.ToString

      Me.UserControlFileButtonDontCopy.LabelXTitle.Text = "Don't copy"
      Me.UserControlFileButtonDontCopy.LabelXDescription.Text = "No files will be changed. Leave this file in the destination folder:"
      ' FileInfo reads these values from disk, so any failure here jumps to the Catch and the
      ' remaining labels keep their designer text.
      Me.UserControlFileButtonDontCopy.LabelXDetail.Text = "Filename : " & destfileInfo.Name _
                                                          & vbCrLf & "Directory : " & destfileInfo.DirectoryName _
                                                          & vbCrLf & "Size : " & destfileInfo.Length.ToString _
                                                          & " Modify Date : " & destfileInfo.LastWriteTime.ToString

      Me.UserControlFileButtonKeepboth.LabelXTitle.Text = "Copy but keep both files"
      Me.UserControlFileButtonKeepboth.LabelXDescription.Text = "The file you are submitting will be renamed."

      ' The counter starts at 1 and rises until no file exists, e.g. report.sql with report(1).sql
      ' already present gives report(2).sql.
      Dim i As Integer = 1
      Dim filePath As String = System.IO.Path.Combine(destfileInfo.DirectoryName, System.IO.Path.GetFileNameWithoutExtension(destfileInfo.Name) & "(" & i.ToString & ")" & destfileInfo.Extension)

      While System.IO.File.Exists(filePath)
        i += 1
        filePath = System.IO.Path.Combine(destfileInfo.DirectoryName, System.IO.Path.GetFileNameWithoutExtension(destfileInfo.Name) & "(" & i.ToString & ")" & destfileInfo.Extension)
      End While

      Me.UserControlFileButtonKeepboth.LabelXDetail.Text = "New filename : " & System.IO.Path.GetFileName(filePath)
      ' Stored so the keep-both copy uses exactly the name shown to the user.
      _Newfilename = filePath
    Catch ex As Exception
      ' Errors are only shown, not rethrown, so the dialog can still open with partly filled
      ' labels.
      DevComponents.DotNetBar.MessageBoxEx.Show("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace, "Submit Script", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Try
  End Sub

  Private Sub dlgFileOption_MouseEnter(sender As Object, e As System.EventArgs) Handles Me.MouseEnter
    UserControlFileButtonCopyReplace.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
    UserControlFileButtonDontCopy.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
    UserControlFileButtonKeepboth.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
  End Sub

  Private Sub UserControlFileButtonCopyReplace_onUserSelect() Handles UserControlFileButtonCopyReplace.onUserSelect
    Dim fileinfo As New IO.FileInfo(_destfile)
    ' For a read-only destination DialogResult is left unset, so a modal dialog stays open for
    ' another choice.
    If fileinfo.IsReadOnly Then
      DevComponents.DotNetBar.MessageBoxEx.Show(_destfile & " is mark as read only, cannot be overwritten.", "Readonly", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Else
      ' True lets File.Copy overwrite the existing destination.
      IO.File.Copy(_srcfile, _destfile, True)
      Me.DialogResult = Windows.Forms.DialogResult.OK
    End If
  End Sub

  Private Sub UserControlFileButtonDontCopy_onUserSelect() Handles UserControlFileButtonDontCopy.onUserSelect
    ' This also returns OK, so the caller cannot tell this choice apart from the two copying ones
    ' by the result alone.
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub
  Private Sub UserControlFileButtonKeepboth_onUserSelect() Handles UserControlFileButtonKeepboth.onUserSelect
    ' Without an overwrite flag, File.Copy throws if this name was taken after Setupdialog checked
    ' it.
    IO.File.Copy(_srcfile, _Newfilename)
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub

  Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
  End Sub
End Class
