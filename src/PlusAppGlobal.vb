''' <summary>
''' Values shared by the main window and the editors.
''' </summary>
Friend Class PlusAppGlobal
    ''' <summary>
    ''' Debug states as SetDebugState takes them: 0 inactive, 1 active.
    ''' </summary>
    Friend Enum DebugState
        STATE_NONE = 0
        STATE_DEBUG = 1
    End Enum
End Class
