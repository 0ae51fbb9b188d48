''' <summary>
''' Plain record of one task's string fields, all starting as Nothing, with no behavior or
''' validation.
''' </summary>
Friend Class TaskItem    

    Public Fullpath As String

    Public GUID As String
    Public Display As String
    Public Description As String
    Public Script As String
    Public Parameter As String
    Public FolderGUID As String
    Public Confirm As String
    Public Log As String

End Class
