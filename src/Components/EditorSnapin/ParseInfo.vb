' Holds the results of parsing a command line for the editor: the command name and its CmdletInfo,
' a collection of options, and the current option and argument text. It only stores what callers
' set. Options is created once and returned by reference, so callers fill it directly.
Imports System.Management.Automation
Imports PSP.Components.EditorSnapin

Namespace Components.EditorSnapin
Friend Class ParseInfo
	Private _options As New Collection
	Private _commandlet As String = ""
	Private _commandinfo As CmdletInfo
    Private _curargs As String = ""
    Private _curoption As String = ""
    Public Property CurOption() As String
        Get
            Return _curoption
        End Get
        Set(ByVal value As String)
            _curoption = value
        End Set
    End Property
	Public ReadOnly Property Options() As Collection
		Get
			Return _options
		End Get
	End Property
	Public Property Commandlet() As String
		Get
			Return _commandlet
		End Get
		Set(ByVal value As String)
			_commandlet = value
		End Set
	End Property
	Public Property CommandInfo() As CmdletInfo
		Get
			Return _commandinfo
		End Get
		Set(ByVal value As CmdletInfo)
			_commandinfo = value
		End Set
	End Property
    Public Property CurArgs() As String
        Get
            Return _curargs
        End Get
        Set(ByVal value As String)
            _curargs = value
        End Set
    End Property
End Class
End Namespace
