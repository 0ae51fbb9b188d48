Partial Class PSPlusApp

    Public Delegate Sub onExecutionStartEventHandler()
    Public Delegate Sub onExecutionEndEventHandler()

End Class
