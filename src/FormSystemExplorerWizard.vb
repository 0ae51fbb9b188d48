' Edits the properties of the selected tree node through a modal wizard. setup copies the node's
' SystemNodeProperties tag into the controls, shows the form, and on OK writes the edited values
' and image back to the node and its tag. On cancel it removes a node that was just added. The
' Next and Finish handlers validate the entries, and only Finish sets the OK result.
' PictureBoxFolderImage holds the image to be saved, and the radio buttons and image button switch
' it.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports PSP.CShared
Imports PSP.CGlobal
Public Class FormSystemExplorerWizard
    ''' <summary>
    ''' True while setup fills the controls, so the default-radio handler can tell population apart
    ''' from a user click.
    ''' </summary>
    Dim insetup As Boolean = True
    ''' <summary>
    ''' The tree must have a selected node whose Tag is a SystemNodeProperties. newnode marks a node
    ''' the caller just added, so cancelling discards it.
    ''' </summary>
    Public Sub setup(ByRef tree As DevComponents.AdvTree.AdvTree, Optional ByVal newnode As Boolean = False)
        insetup = True
        Dim node As DevComponents.AdvTree.Node = tree.SelectedNode
        Dim tagobj As SystemNodeProperties = TryCast(node.Tag, SystemNodeProperties)
        'populate dialog box
        TextBoxNodeName.Text = tagobj.Name
        RadioButtonDefault.Checked = True
        If tagobj.Image Is Nothing Then
            RadioButtonDefault.Checked = True
        Else
            PictureBoxSelectImage.Image = tagobj.Image
            RadioButtonDefault.Checked = False
            RadioButtonCustom.Checked = True
        End If
        TextBoxNodeDescription.Text = tagobj.Description
        ' An empty or whitespace-only property means the feature is off, so the box is cleared and
        ' disabled.
        If tagobj.Property.Trim = "" Then
            TextBoxProcessProperty.Text = ""
            chkUseProperty.Checked = False
            TextBoxProcessProperty.Enabled = False
        Else
            TextBoxProcessProperty.Text = tagobj.Property
            chkUseProperty.Checked = True
            TextBoxProcessProperty.Enabled = True
        End If
        TextBoxProcessScript.Text = tagobj.Script
        ' Cleared before ShowDialog so radio changes the user makes are not treated as setup.
        insetup = False

        'run dialog box for input
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'update node
            node.Text = TextBoxNodeName.Text
            ' PictureBoxFolderImage holds either the default image or the custom one, depending on
            ' the radio choice.
            node.Image = PictureBoxFolderImage.Image
            tagobj.Name = TextBoxNodeName.Text
            tagobj.Description = Me.TextBoxNodeDescription.Text
            If chkUseProperty.Checked Then
                tagobj.Property = TextBoxProcessProperty.Text
            Else
                ' With the box unchecked the property is stored empty, which setup reads back as
                ' unused.
                tagobj.Property = ""
            End If
            tagobj.Script = TextBoxProcessScript.Text
            tagobj.Image = PictureBoxFolderImage.Image
            node.Tag = tagobj
        Else
            If newnode Then
                ' Cancelling a new node removes it and then selects the first root node, if any
                ' remain.
                node.Remove()
                If tree.Nodes.Count > 0 Then tree.SelectedNode = tree.Nodes(0)
            End If
        End If

    End Sub

    Private Sub chkUseProperty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseProperty.CheckedChanged
        If chkUseProperty.Checked Then
            TextBoxProcessProperty.Enabled = True
        Else
            TextBoxProcessProperty.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the event keeps the wizard open when the property is required but blank.
    ''' </summary>
    Private Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Wizard1.FinishButtonClick
        If chkUseProperty.Checked Then
            If TextBoxProcessProperty.Text.Trim().Length = 0 Then
                MessageBoxEx.Show("Property field can not be blank when ""Use this property"" is checked", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
                Exit Sub
            End If
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub WizardPageProcessDescription_NextButtonClick(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardPageProcessDescription.NextButtonClick
        ' Blocks leaving the description page while the name is empty or only whitespace.
        If TextBoxNodeName.Text.Trim() = "" Then
            MessageBoxEx.Show("Name field can not be blank", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub

    Private Sub ButtonXImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonXImage.Click
        Try
            Dim drslt As System.Windows.Forms.DialogResult
            With OpenFileDialog1
                .AddExtension = True
                .CheckFileExists = True
                .CheckPathExists = True
                .DefaultExt = ".bmp"
                .DereferenceLinks = True
                .Filter = "All image files(*.bmp,*gif,*.jpg,*.jpeg,*.png*.ico,*.emg,*.wmf)|*.bmp;*gif;*.jpg;*.jpeg;*.png;*.ico;*.emg;*.wmf|All Files|*.*"
                .Multiselect = True
                .RestoreDirectory = True
                .ShowHelp = False
                .ShowReadOnly = False
                .Title = "Open image"
                .ValidateNames = True
                .FileName = ""

                drslt = .ShowDialog()

                ' Any result other than Cancel loads .FileName, which is the first file when
                ' several are picked.
                If drslt <> System.Windows.Forms.DialogResult.Cancel Then
                    Dim bmp As Image = Image.FromFile(.FileName)
                    ' Both sides must be 16 to 32 pixels inclusive. For example, 24x32 is
                    ' accepted, while 48x48 or 16x8 is disposed and rejected.
                    If 16 <= bmp.Size.Height And bmp.Size.Height <= 32 And 16 <= bmp.Size.Width And bmp.Size.Width <= 32 Then
                        PictureBoxFolderImage.Image = bmp
                        PictureBoxSelectImage.Image = bmp
                    Else
                        bmp.Dispose()
                        MessageBoxEx.Show("The image selected must be between 16x16 to 32x32 image size. Please select another image", "Folder Image Selection", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End If

                End If
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub RadioButtonDefault_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonDefault.CheckedChanged
        If RadioButtonDefault.Checked Then
            ButtonXImage.Enabled = False
            'hold default image
            PictureBoxFolderImage.Image = PictureBoxDefault.Image
        Else
            ' Turns the default and selected images into bytes with the image's type converter and
            ' compares them as Base64 text, to detect a selection that is just the default.
            Dim itc As System.ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(PictureBoxFolderImage.Image.GetType)
            Dim imgstr As String = System.Convert.ToBase64String(itc.ConvertTo(PictureBoxDefault.Image, GetType(Byte())))
            Dim imgstrop As String = System.Convert.ToBase64String(itc.ConvertTo(PictureBoxSelectImage.Image, GetType(Byte())))
            ButtonXImage.Enabled = True
            ' During setup, an identical image means no real custom image, so default is
            ' re-checked. After setup the button stays enabled so the user can pick one.
            If imgstr = imgstrop Then
                If insetup Then
                    RadioButtonDefault.Checked = True
                    ButtonXImage.Enabled = False
                End If
            Else
                ' A different selected image becomes the image saved on OK.
                PictureBoxFolderImage.Image = PictureBoxSelectImage.Image
            End If

        End If
    End Sub

End Class
