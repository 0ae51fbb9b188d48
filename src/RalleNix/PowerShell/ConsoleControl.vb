Imports Microsoft.Win32.SafeHandles
Imports PSP.NativeAPI

Namespace RalleNix.PowerShell.ConsoleControl
    ''' <summary>
    ''' Console state reached as RalleNix.PowerShell.ConsoleControl.*: the input mode and the screen
    ''' buffer of the program's console control.
    ''' </summary>
    Friend Module ConsoleModule

        ''' <summary>
        ''' Insert mode makes typed characters insert at the caret; without it they overwrite.
        ''' </summary>
        Public Property ConsoleMode() As Native.ConsoleModes = Native.ConsoleModes.Insert Or Native.ConsoleModes.Extended

        Function GetActiveScreenBufferHandle() As SafeFileHandle
            Return New SafeFileHandle(Native.GetStdHandle(Native.StdHandle.OutputHandle), False)
        End Function

        Function GetConsoleScreenBufferInfo(ByVal handle As SafeFileHandle) As Native.CONSOLE_SCREEN_BUFFER_INFO
            Native.AllocConsole()
            Return PSP.ST.Components.ConsoleControl.Current.GetScreenBufferInfo()
        End Function

    End Module
End Namespace
