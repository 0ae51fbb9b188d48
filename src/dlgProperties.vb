' Shows a modal properties dialog for one tree entry. It sets the icon and visible fields by entry
' type, fills them from the entry and, on OK, writes the edited values back into the same object.
' ShowDialog is the entry point and stores the entry in _entry, so the handlers can read its type
' and original content. While the dialog is open, the handlers set _isModified and _isBlock.
' Renaming a linked script also rewrites matching rows of the code-expansion editor table, and
' shortcut edits update two global lookup maps.
Imports DevComponents.DotNetBar
Public Class dlgProperties
    Inherits System.Windows.Forms.Form

#Region " Constructors, Initialization, etc... "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' ResizeRedraw repaints the whole client area on every resize, and double buffering keeps
        ' that repaint from flickering.
        Me.ResizeRedraw = True 'Force Resize
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Fields "

    ''' <summary>
    ''' Set by the text and unblock handlers during the dialog and by the comparisons after OK; when
    ''' True, the entry's Modified time becomes Now. Friend, so the caller can read it after
    ''' ShowDialog returns.
    ''' </summary>
    Friend _isModified As Boolean
    ''' <summary>
    ''' True while the entry's tags carry the "*BLOCKED" suffix; the unblock button clears it, and
    ''' on OK it decides whether the suffix is appended again.
    ''' </summary>
    Friend _isBlock As Boolean
    ''' <summary>
    ''' Starts as a new TreeEntry so handlers that run before ShowDialog have an object whose Type
    ''' they can read.
    ''' </summary>
    Private _entry As New TreeEntry
#End Region

#Region " Methods "

    ''' <summary>
    ''' For Script entries this returns False only when Path.GetFileName throws on the content text;
    ''' every other type returns True.
    ''' </summary>
    Private Function isValidPath() As Boolean
        Try
            If _entry.Type = TreeEntry.EntryType.Script Then
                Dim lFilename As String = System.IO.Path.GetFileName(txtContent.Text)
            End If
            Return True
        Catch Ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the same entry updated in place on OK, or Nothing on cancel or when the entry has no
    ''' name. Shadows hides Form.ShowDialog for callers using this type.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal entry As TreeEntry, ByVal _readOnly As Boolean) As Object
        If entry.Name Is Nothing Then Return Nothing
        Me.Text = entry.Name & " Properties"

        _entry = entry

        ' A midnight default date counts as unset and is replaced with the current time; this
        ' writes to the entry even if the dialog is later cancelled.
        If entry.Created = #12:00:00 AM# Then entry.Created = Now
        If entry.Modified = #12:00:00 AM# Then entry.Modified = Now
        ' TreeView and Folder hide content and shortcut. OneLiner and EmbeddedScript get a
        ' multiline monospaced box. Script gets a single-line path box plus the embed checkbox.
        Select Case entry.Type
            Case TreeEntry.EntryType.TreeView
                imgType.Image = DialogNodesImageList.Images(4)
                lblContent.Visible = False
                txtContent.Visible = False
                txtShortcut.Visible = False
                lblShortcut.Visible = False
                CheckBoxEmbed.Visible = False
            Case TreeEntry.EntryType.Folder
                imgType.Image = DialogNodesImageList.Images(0)
                lblContent.Visible = False
                txtContent.Visible = False
                lblShortcut.Visible = False
                txtShortcut.Visible = False
                CheckBoxEmbed.Visible = False
            Case TreeEntry.EntryType.OneLiner
                imgType.Image = DialogNodesImageList.Images(1)
                txtContent.Multiline = True
                txtContent.ScrollBars = ScrollBars.Vertical
                txtContent.Font = New Font("Courier New", 9)
                txtContent.Width = txtDescription.Width
                lblContent.Text = "One-Liner:"
                lblContent.Visible = True
                txtContent.Visible = True
                lblShortcut.Visible = True
                txtShortcut.Visible = True
                CheckBoxEmbed.Visible = False
            Case TreeEntry.EntryType.Script
                imgType.Image = DialogNodesImageList.Images(3)
                txtContent.Multiline = False
                lblContent.Text = "Script File:"
                ' Keeps the path box at single-line height; the resize handler repeats this.
                txtContent.Height = txtShortcut.Height
                lblContent.Visible = True
                txtContent.Visible = True
                txtContent.Width = txtDescription.Width
                lblShortcut.Visible = False
                txtShortcut.Visible = False
                CheckBoxEmbed.Visible = True
            Case TreeEntry.EntryType.EmbeddedScript
                imgType.Image = DialogNodesImageList.Images(2)
                txtContent.Multiline = True
                txtContent.ScrollBars = ScrollBars.Both
                txtContent.WordWrap = False
                txtContent.Font = New Font("Courier New", 9)
                txtContent.Width = txtDescription.Width
                lblContent.Visible = True
                txtContent.Visible = True
                lblShortcut.Visible = False
                txtShortcut.Visible = False
                CheckBoxEmbed.Visible = False
        End Select

        lblVersion.Text = entry.Version.ToString
        txtName.Text = entry.Name
        txtDescription.Text = entry.Description
        lblCreated.Text = entry.Created.ToString
        lblModified.Text = entry.Modified.ToString
        txtContent.Text = entry.Content
        txtShortcut.Text = entry.Shortcut
        ' "*BLOCKED" is 8 characters, so tags "net*BLOCKED" are shown as "net" and the unblock
        ' button appears.
        If entry.Tags.EndsWith("*BLOCKED") Then
            TextBoxTags.Text = entry.Tags.Substring(0, entry.Tags.Length - 8)
            ButtonUnBlock.Visible = True
            _isBlock = True
        Else
            TextBoxTags.Text = entry.Tags
            ButtonUnBlock.Visible = False
            _isBlock = False
        End If
        ' OK starts disabled when a script path cannot be parsed.
        btnOK.Enabled = isValidPath()
        txtName.Focus()

        If _readOnly Then
            txtName.Enabled = False
            txtDescription.Enabled = False
            TextBoxTags.Enabled = False
            txtShortcut.Enabled = False
            txtContent.Enabled = False
            CheckBoxEmbed.Enabled = False
        End If

        ' Reset here because assigning Text to the boxes above fires the TextChanged handlers,
        ' which set the flag.
        _isModified = False
        If MyBase.ShowDialog = Windows.Forms.DialogResult.OK Then
            'update entry if there are any changes'
            If entry.GUID = Nothing Then
                'This node didn't have a guid (older version)'
                entry.GUID = [Guid].NewGuid
                _isModified = True
            ElseIf entry.GUID = [Guid].Empty Then
                'Create New Entry
                entry.GUID = [Guid].NewGuid
                _isModified = True
            End If
            If entry.Name <> txtName.Text Then
                entry.Name = txtName.Text
                _isModified = True
            End If
            If entry.Description <> txtDescription.Text Then entry.Description = txtDescription.Text : _isModified = True
            ' Compared trimmed, so whitespace-only edits are ignored; the untrimmed text is what
            ' gets stored.
            If entry.Content.Trim <> txtContent.Text.Trim Then
                'Update any code expansion field values with new path if its a script file
                If entry.Type = TreeEntry.EntryType.Script Then
                Try

                    Dim dataset As System.Data.DataSet = Global.PSP.Components.CodeExpansion.Database.GetEditorDatabase()
                    ' Finds editor rows linked to the old path; single quotes are doubled so the
                    ' path is escaped inside the filter expression.
                    Dim rows() As System.Data.DataRow = dataset.Tables("Editor").Select("Document_Filename = '" & entry.Content.Trim.Replace("'", "''") & "'")
                    If rows.Length > 0 Then
                        Dim oldrow As System.Data.DataRow
                        Dim newrow As System.Data.DataRow
                        ' Loops over the array returned by Select, so removing rows from the table
                        ' does not disturb the loop.
                        For Each oldrow In rows
                            newrow = dataset.Tables("Editor").NewRow
                            newrow("Type") = oldrow("Type")
                            ' Rows matched the old path exactly, so "C:\a.ps1" becomes "D:\b.ps1"
                            ' here.
                            newrow("Document_Filename") = oldrow("Document_Filename").ToString.Replace(entry.Content.Trim, txtContent.Text.Trim)
                            newrow("StartOff") = oldrow("StartOff")
                            newrow("Endoff") = oldrow("Endoff")
                            newrow("ParseData") = oldrow("ParseData")
                            newrow("Line") = oldrow("Line")
                            newrow("Text") = oldrow("Text")
                            ' Each matched row is replaced by a copy carrying the new path, with
                            ' every other field kept.
                            dataset.Tables("Editor").Rows.Add(newrow)
                            dataset.Tables("Editor").Rows.Remove(oldrow)
                        Next
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    MessageBoxEx.Show("Error: " & ex.Message & ". Unable to change the linked file location.", "Properties", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Restores the old path, so the assignment below keeps the original content,
                    ' though _isModified still becomes True.
                    txtContent.Text = entry.Content.Trim
                End Try
                End If
                entry.Content = txtContent.Text
                _isModified = True
            End If
            If entry.Shortcut <> txtShortcut.Text Then
                ' The reverse map is keyed by lowercase shortcut, so the old key is removed before
                ' the new one is added.
                If Not String.IsNullOrEmpty(entry.Shortcut) Then GlobalVars.QuickClickShortcutRef.Remove(entry.Shortcut.ToLower)
                entry.Shortcut = txtShortcut.Text
                _isModified = True
                If txtShortcut.Text <> "" Then
                    ' The forward map holds the shortcut as typed under the entry's GUID, which
                    ' was assigned above for new entries. The reverse map holds the lowercase
                    ' shortcut pointing to that GUID.
                    GlobalVars.QuickClickShortcut(entry.GUID) = txtShortcut.Text
                    GlobalVars.QuickClickShortcutRef(txtShortcut.Text.ToLower) = entry.GUID
                Else
                    ' Clearing the shortcut only needs the forward removal, since the reverse key
                    ' was already removed above.
                    GlobalVars.QuickClickShortcut.Remove(entry.GUID)
                End If
            End If
            ' The stored tags are compared without the suffix, so the suffix alone never counts as
            ' a change.
            If entry.Tags.EndsWith("*BLOCKED") Then
                If entry.Tags.Substring(0, entry.Tags.Length - 8) <> TextBoxTags.Text Then _isModified = True
            Else
                If entry.Tags <> TextBoxTags.Text Then _isModified = True
            End If
            ' The suffix is appended again unless the unblock button was pressed.
            If _isBlock Then
                entry.Tags = TextBoxTags.Text & "*BLOCKED"
            Else
                entry.Tags = TextBoxTags.Text
            End If
            If _isModified Then entry.Modified = Now

            Return entry
        End If
        Return Nothing
    End Function

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' A changed script path must point to an existing file; an unchanged path is accepted even if
    ''' the file is missing.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'don't allow OK if file doesn't exist.
        If _entry.Type = TreeEntry.EntryType.Script Then
            If _entry.Content.Trim <> txtContent.Text.Trim AndAlso Not System.IO.File.Exists(txtContent.Text.Trim) Then
                MessageBoxEx.Show("The file you specified does not exist. Script filename update cancelled.", "Properties", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The result stays None, which keeps the dialog open.
                Me.DialogResult = DialogResult.None
                Return
            End If
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' A Cancel result makes ShowDialog return Nothing and leave the entry's fields unchanged.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        _isModified = True
    End Sub
    Private Sub txtDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        _isModified = True
    End Sub

    Private Sub txtContent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtContent.TextChanged
        _isModified = True
        ' Runs again on every keystroke, so OK tracks whether the current text parses as a path.
        btnOK.Enabled = isValidPath()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        imgType.Image = DialogNodesImageList.Images(0)

    End Sub


    Private Sub dlgProperties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' A maximized form is refreshed so the whole surface repaints.
        If Me.WindowState = FormWindowState.Maximized Then
            Me.Refresh()
        End If
        If _entry.Type = TreeEntry.EntryType.Script Then
            txtContent.Height = txtShortcut.Height
        End If
    End Sub

    ''' <summary>
    ''' Only takes effect on OK: tags are then saved without the suffix and the entry counts as
    ''' modified.
    ''' </summary>
    Private Sub ButtonUnBlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnBlock.Click
        ButtonUnBlock.Visible = False
        _isBlock = False
        _isModified = True
    End Sub

#End Region

End Class
