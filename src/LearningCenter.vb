''' <summary>
''' The help window. Closing it is handled by the main window, which normally only hides it.
''' </summary>
Public Class LearningCenter

    Friend Sub New(ByVal main As PSPlusApp)
        InitializeComponent()
        Me.Icon = main.Icon
        Me.ShowIcon = True
    End Sub

    Friend Sub changeTitle(ByVal title As String)
        Me.Text = title
    End Sub

    Friend Sub ShowHideItem(ByVal show As Boolean)
        WebHelp1.ShowHideItem(show)
    End Sub

    ''' <summary>
    ''' Keeps the window above others or not; the button text offers the opposite.
    ''' </summary>
    Friend Sub ChangeTopMost(ByVal topmost As Boolean)
        Me.TopMost = topmost
        WebHelp1.ButtonXTopMost.Text = If(topmost, "Release top", "Keep on top")
    End Sub

End Class
