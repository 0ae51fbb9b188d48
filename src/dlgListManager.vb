' Two keyword lists are edited in this dialog, one per text box, stored in the files keyfilename1
' and keyfilename2 and mirrored in the shared dictionary _authorizedexec, where True marks the
' white list and False the black list. On load the dictionary fills the boxes. On OK the boxes are
' written to the files, then the dictionary is rebuilt from those files, so saving must come
' first.
Imports System.IO
Public Class dlgListManager

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        SaveAuthorizedKeywords()
        LoadAuthorizedKeywords()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgListManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Load authorized keywords to Textboxes
        For Each kkey As String In _authorizedexec.Keys
            ' A True value puts the keyword in the white box and False puts it in the black box.
            If _authorizedexec(kkey) Then
                TextBoxWhite.Text += kkey & vbCrLf
            Else
                TextBoxBlack.Text += kkey & vbCrLf
            End If
        Next

    End Sub

   
    Private Sub LoadAuthorizedKeywords()
        Try
            ' Clearing first means keywords removed from the files also leave the dictionary.
            _authorizedexec.Clear()
            ' Load authorized Keywords from file
            If File.Exists(keyfilename2) Then
                Dim textReader As StreamReader = File.OpenText(keyfilename2)
                Dim line As String
                While Not textReader.EndOfStream
                    ' Lines are trimmed and lowercased, so " LS " and "ls" count as one keyword;
                    ' blank lines are skipped.
                    line = textReader.ReadLine.Trim.ToLower
                    If line <> "" AndAlso Not _authorizedexec.ContainsKey(line) Then
                        _authorizedexec.Add(line, False)
                    End If
                End While
                textReader.Close()
            End If
            ' The black file is read first, so a keyword in both files keeps False. For example,
            ' "ls" is added as False from keyfilename2 and skipped here.
            If File.Exists(keyfilename1) Then
                Dim textReader2 As StreamReader = File.OpenText(keyfilename1)
                Dim line As String
                While Not textReader2.EndOfStream
                    line = textReader2.ReadLine.Trim.ToLower
                    If line <> "" AndAlso Not _authorizedexec.ContainsKey(line) Then
                        _authorizedexec.Add(line, True)
                    End If
                End While
                textReader2.Close()
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown, so the dictionary may be left partly filled.
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub SaveAuthorizedKeywords()
        Try
            Dim textWriter1 As StreamWriter = File.CreateText(keyfilename1)
            Dim textWriter2 As StreamWriter = File.CreateText(keyfilename2)
            ' Box text is written as-is and only normalized when it is read back.
            textWriter1.WriteLine(TextBoxWhite.Text)
            textWriter2.WriteLine(TextBoxBlack.Text)
            textWriter1.Close()
            textWriter2.Close()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

End Class
