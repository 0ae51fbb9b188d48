' Gives scripts a single PSPTab, created in the constructor and returned by CurrentTab. That
' object reads GlobalVars._CurrentTab on every property access, so it follows the selected tab
' without being rebuilt.
Imports System.ComponentModel
Imports System.Management.Automation
Imports PSP.Components.PlusHost.ConsoleHost
Imports PSP.ClientObjects
Imports PSP.ST.Components
Namespace ClientObjects
    Friend Class PSPTabCollection
        <Description("Gets an object that contains properties and methods for managing the current tab.")> _
 Friend CurTab As PSPTab
        Private setTabname As String = ""

        <Description("Gets an object that contains properties and methods for managing the current tab.")> _
Public ReadOnly Property CurrentTab() As PSPTab
            Get
                Return CurTab
            End Get
        End Property

        Public Delegate Sub _CreateNewFile(ByVal extension As String, ByVal Title As String, ByVal tooltip As String)
        Public Delegate Sub _OpenFile(ByVal path As String)
        Public Delegate Sub _SelectBarTab(ByVal tabname As String)

        Public Sub New()
            CurTab = New PSPTab()
        End Sub

    End Class
End Namespace
