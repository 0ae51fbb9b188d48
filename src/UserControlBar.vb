''' <summary>
''' The main window's document bar: a DotNetBar Bar that holds a tab (DockContainerItem) for the
''' console, the start page, the web help and each open document.
''' </summary>
Public Class UserControlBar
    Inherits DevComponents.DotNetBar.Bar
End Class
