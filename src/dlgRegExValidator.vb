' Provides a dialog for testing a regular expression: checking that the pattern compiles, listing
' each match found in the value text, and colouring those matches red in the rich text box. Both
' Validate and Match first compile the pattern through IsValidRegex. Match then runs a Multiline
' search, resets the text to black, and highlights each match by searching forward from the shared
' _start offset. Because of that offset, repeated match values colour successive occurrences in
' order.
Imports System.Text.RegularExpressions

Public Class dlgRegExValidator

    Private Const VALID_REGEX_MESSAGE = "Valid regular expression."
    Private Const INVALID_REGEX_MESSAGE = "Not a valid regular expression."
    Private Const NO_MATCHES_FOUND_MESSAGE = "No matches found."
    ''' <summary>
    ''' Offset where the next highlight search begins. It is reset to 0 on each Match run and moved
    ''' past each highlighted occurrence. For "ab ab" with two "ab" matches, the first is found at 0
    ''' and _start becomes 2, so the second is found at 3.
    ''' </summary>
    Private _start As Integer = 0

    Private Sub ButtonXValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXValidate.Click
        If IsValidRegex(TextBoxXRegEx.Text) Then
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, VALID_REGEX_MESSAGE, "Validate", MessageBoxButtons.OK)
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, INVALID_REGEX_MESSAGE, "Validate", MessageBoxButtons.OK)
            TextBoxXRegEx.SelectAll()
            TextBoxXRegEx.Focus()
        End If
    End Sub

    Private Sub ButtonXMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXMatch.Click

        Dim foundMatches As String = ""
        ' Clear earlier results so a failed pattern leaves no stale output.
        TextBoxXMatchesFound.Text = ""

        If IsValidRegex(TextBoxXRegEx.Text) Then
            If IsMatchFound(RichTextBoxExValue.Text, TextBoxXRegEx.Text, foundMatches) Then
                TextBoxXMatchesFound.Text = foundMatches
            Else
                TextBoxXMatchesFound.Text = NO_MATCHES_FOUND_MESSAGE
            End If
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, INVALID_REGEX_MESSAGE, "Match", MessageBoxButtons.OK)
            TextBoxXRegEx.SelectAll()
            TextBoxXRegEx.Focus()
        End If
    End Sub

    Private Function IsValidRegex(ByVal regexString As String) As Boolean
        Try
            ' A malformed pattern makes the constructor throw ArgumentException, and only that
            ' exception is caught.
            Dim rx As New Regex(regexString)
            Return True
        Catch ex As ArgumentException
            Return False
        End Try
    End Function

    Private Function IsMatchFound(ByVal valueToMatch As String, ByVal regexValue As String, ByRef foundMatches As String) As Boolean
        Dim matches As MatchCollection = Regex.Matches(valueToMatch, regexValue, RegexOptions.Multiline)

        TextBoxXMatchesFound.Clear()

        ' Repaint all text black so highlights from a previous run do not linger.
        RichTextBoxExValue.SelectAll()
        RichTextBoxExValue.SelectionColor = Color.Black
        RichTextBoxExValue.DeselectAll()
        RichTextBoxExValue.Refresh()

        If matches.Count > 0 Then
            Dim m As Match
            foundMatches = ""
            _start = 0

            ' Every match adds a line to foundMatches, including empty matches, even though
            ' HighlightText skips those.
            For Each m In matches
                foundMatches &= m.Value & Environment.NewLine
                HighlightText(m.Value)
            Next

            RichTextBoxExValue.Refresh()

            Return True
        End If

        Return False
    End Function

    Private Sub HighlightText(ByVal text As String)
        Dim textLen As Integer = text.Length
        Dim foundAt As Integer = 0

        ' avoid matching empty strings -- a regex match can have Value = ""
        If text.Length > 0 Then
            ' The search ends at the text length, bounding Find to the rest of the box after
            ' _start.
            foundAt = FindMyText(text.Trim(), _start, RichTextBoxExValue.Text.Length)

            If foundAt >= 0 Then
                RichTextBoxExValue.Select(foundAt, textLen)
                RichTextBoxExValue.SelectionColor = Color.Red
                ' When the text is not found, _start is left unchanged, so the next match searches
                ' from the same place.
                _start = foundAt + textLen
            End If
        End If
    End Sub

    ' Select a string in rtb between start and end.
    Private Function FindMyText(ByVal txtToSearch As String, ByVal searchStart As Integer, ByVal searchEnd As Integer) As Integer
        Dim retVal As Integer = 0
        Dim returnPos As Integer = -1

        If (searchStart > 0 AndAlso searchEnd > 0) Then
            If searchStart = 0 Then
                RichTextBoxExValue.Undo()
            End If
        End If

        If (searchStart >= 0) Then
            ' The end must lie past the start, so once _start reaches the end of the text, nothing
            ' more is searched.
            If (searchEnd > searchStart OrElse searchEnd = -1) Then
                ' Find returns -1 when there is no occurrence, and that value is passed back
                ' unchanged.
                retVal = RichTextBoxExValue.Find(txtToSearch, searchStart, searchEnd, RichTextBoxFinds.None)
                If (retVal <> -1) Then
                    returnPos = retVal
                End If
            End If
        End If

        Return returnPos
    End Function

    Private Sub TextBoxXRegEx_ButtonCustomClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxXRegEx.ButtonCustomClick

        ' Clipboard.SetText rejects an empty string, so copying happens only when there is text.
        If TextBoxXRegEx.Text.Length > 0 Then
            Clipboard.SetText(TextBoxXRegEx.Text)
        End If
    End Sub

    Private Sub TextBoxXRegEx_ButtonCustom2Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxXRegEx.ButtonCustom2Click

        TextBoxXRegEx.Text = ""
    End Sub


    Private Sub ButtonXClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXClear.Click
        RichTextBoxExValue.Text = ""
    End Sub
End Class
