' Exposes the solution set list to scripts. One PSPSolutionSet is built in the constructor and
' returned by CurrentSolutionSet. AddExisting opens a solution set file in the library pane by
' calling LoadNewPaneAPI on the main form's thread.
Imports System.ComponentModel
Imports System.Management.Automation
Imports PSP.Components.PlusHost.ConsoleHost
Imports PSP.ClientObjects
Imports PSP.ST.Components
Imports PSP.ClientTree
Namespace ClientObjects
    Friend Class PSPSolutionSetCollection

        <Description("Gets an object that contains properties and methods for managing the current Solution Set.")> _
               Friend CurSolutionSet As PSPSolutionSet

        <Description("Get current selected soultion set.")> _
Public ReadOnly Property CurrentSolutionSet() As PSPSolutionSet
            Get
                Return CurSolutionSet
            End Get
        End Property
        <Description("Add an existing Solution Set.")> _
Public Sub AddExisting(ByVal path As String)
            ' The title is the file name without its extension, and the description is that name,
            ' a line break, then the full path. For D:\Sets\Tools.set the title is Tools.
            GlobalVars._mainapp.Invoke(New _LoadNewPane(AddressOf GlobalVars._mainapp.QuickClickLibrary.LoadNewPaneAPI), path, System.IO.Path.GetFileNameWithoutExtension(path), System.IO.Path.GetFileNameWithoutExtension(path) & vbCrLf & path)
        End Sub
        Public Delegate Sub _InvokeCall(ByVal name As String)
        Public Delegate Sub _InvokeCall1(ByVal name As String, ByVal filepath As String)
        ''' <summary>
        ''' Shape used by AddExisting for LoadNewPaneAPI: path, title and description, in that
        ''' order.
        ''' </summary>
        Public Delegate Sub _LoadNewPane(ByVal path As String, ByVal title As String, ByVal description As String)
        Public Sub New()
            CurSolutionSet = New PSPSolutionSet()

        End Sub


    End Class
End Namespace
