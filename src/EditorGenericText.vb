''' <summary>
''' Plain-text editor control that keeps its parent as the app object, focuses the main syntax
''' editor when its menu is shown, and reports a .txt document type.
''' </summary>
Friend Class EditorGenericText
    Inherits UserControlEditorBase

    Private _selectedTab As String = Nothing

    ''' <summary>
    ''' CType throws InvalidCastException when parent is not a PSPlusApp, while Nothing passes
    ''' through and leaves _parent unset.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        ' This call is added by the Windows Form Designer.
        _parent = CType(parent, PSPlusApp)
        InitializeComponent()

    End Sub

    Public Overrides Sub ShowMenu()
        Me.ActiveControl = Me.SyntaxEditorMain

        If _parent IsNot Nothing Then
        End If
    End Sub

    Public Overrides Sub HideMenu()

    End Sub

    Friend Overrides Function GetDocType() As String
        Return ".txt"
    End Function
End Class
