Imports System.ComponentModel
Imports PSP.ClientObjects
Imports System.Management.Automation
Imports PSP.ST.Components
Imports PSP.ClientTree
Imports System.Security.Cryptography
Namespace ClientObjects
    ''' <summary>
    ''' Exposes one PSPRemotingConfiguration. It is created with the collection and the same object
    ''' is returned on every access.
    ''' </summary>
    Friend Class PSPRemotingConfigurationCollection

        ''' <summary>
        ''' Friend access lets code in the same assembly reassign this object directly, even though
        ''' the public property is read-only.
        ''' </summary>
        <Description("Contains properties and methods for managing PowerShell Plus Remoting Configurations.")> _
            Friend CurRemotingConfiguration As PSPRemotingConfiguration

        <Description("Gets an object that contains properties and methods for managing the current Remoting Configuration.")> _
    Public ReadOnly Property CurrentRemotingConfiguration() As PSPRemotingConfiguration
            Get
                ' Returns the stored reference, so callers share one object rather than getting a
                ' copy.
                Return CurRemotingConfiguration
            End Get

        End Property


        ''' <summary>
        ''' Delegate signatures for methods taking a remote entry, no argument, or a single string
        ''' name.
        ''' </summary>
        Public Delegate Sub _AddRemote(ByVal RemoteObj As ClassRemoteEntry)

        Public Delegate Sub _InvokeCall()
        Public Delegate Sub _InvokeCall1(ByVal name As String)

        Public Sub New()
            ' Built eagerly here, so the property has an object before any caller reads it.
            CurRemotingConfiguration = New PSPRemotingConfiguration()
        End Sub
    End Class
End Namespace
