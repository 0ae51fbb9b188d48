Imports PSP.NativeAPI
Namespace Components.ConsoleControl
    ''' <summary>
    ''' Colour helpers for the console panel.
    ''' </summary>
    Friend Class Helper

        ''' <summary>
        ''' Screen colour of a console colour index (0-15).
        ''' </summary>
        Shared Function NativeColor2Color(ByVal index As Integer) As Color
            Native.AllocConsole()
            Return PSP.ST.Components.ConsoleControl.Current.ColorOf(index)
        End Function

        ''' <summary>
        ''' The console background of the program; there is no per-program registry entry here, so
        ''' it is the console's own background.
        ''' </summary>
        Shared Function GetConsoleBackgroundColorFromReg(ByVal exePath As String) As Integer
            Native.AllocConsole()
            Return PSP.ST.Components.ConsoleControl.Current.GetBackColor()
        End Function

    End Class
End Namespace
