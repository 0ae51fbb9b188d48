''' <summary>
''' What a second start of the program hands to the first (see Components.IPC.CopyData): the files
''' to open.
''' </summary>
Friend Class PowerShellPlusFile
    ''' <summary>
    ''' File paths separated by tabs.
    ''' </summary>
    Public CommandLine As String = ""
End Class
