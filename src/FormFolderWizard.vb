''' <summary>
''' Wraps the wizard's picture box and two text boxes in properties, so callers read and write the
''' folder image, name and description directly through the form's controls.
''' </summary>
Public Class FormFolderWizard

    Public Property Image() As System.Drawing.Image
        Get
            Return Me.PictureBoxDefaultFolder.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me.PictureBoxDefaultFolder.Image = value
        End Set
    End Property

    Public Property FolderName() As String
        Get
            Return Me.TextBoxNodeName.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxNodeName.Text = value
        End Set
    End Property

    Public Property Key() As String
        Get
            ' This getter always returns the same fixed key, and the setter below discards any
            ' value assigned to it.
            Return "FolderNodeType"
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.TextBoxNodeDescription.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxNodeDescription.Text = value
        End Set
    End Property

End Class
