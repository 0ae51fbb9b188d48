''' <summary>
''' Values shared by the script editors.
''' </summary>
Friend Class BasePSEditorControl
    ''' <summary>
    ''' Status bar colours as WriteStatus takes them: 2 is red.
    ''' </summary>
    Friend Enum StatusTypes
        [Error] = 2
    End Enum
End Class
