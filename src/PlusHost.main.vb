Imports M = PSP.Components.PlusHost.main

''' <summary>
''' In the root namespace the name PlusHost means this class, which hides the namespace
''' Components.PlusHost; so PlusHost.main.* written there reaches the module
''' Components.PlusHost.main through this nested class.
''' </summary>
Partial Friend Class PlusHost
    ''' <summary>
    ''' Holds no storage of its own: every property below reads and writes the same-named member of
    ''' M, so a value set through PlusHost.main is the value M's own code sees, and the reverse.
    ''' </summary>
    Friend Class main

        ''' <summary>
        ''' Repeats M's debug states as constants typed M.Enumdebugstate, so
        ''' PlusHost.main.Enumdebugstate.active written in the root namespace resolves here and
        ''' compares or assigns with debugState without conversion.
        ''' </summary>
        Friend Class Enumdebugstate
            Public Const inactive As M.Enumdebugstate = M.Enumdebugstate.inactive
            Public Const active As M.Enumdebugstate = M.Enumdebugstate.active
            Public Const suspended As M.Enumdebugstate = M.Enumdebugstate.suspended
            Public Const ondemand As M.Enumdebugstate = M.Enumdebugstate.ondemand
        End Class

        ''' <summary>
        ''' Same scheme as Enumdebugstate, for the values EngineState can report.
        ''' </summary>
        Friend Class EngineStateMode
            Public Const Busy As M.EngineStateMode = M.EngineStateMode.Busy
            Public Const InputLoop As M.EngineStateMode = M.EngineStateMode.InputLoop
            Public Const MultiLoop As M.EngineStateMode = M.EngineStateMode.MultiLoop
            Public Const InputLoopWithoutTabexpansion As M.EngineStateMode = M.EngineStateMode.InputLoopWithoutTabexpansion
        End Class

        Shared Property ErrorListAutohide() As Boolean
            Get
                Return M.ErrorListAutohide
            End Get
            Set(ByVal value As Boolean)
                M.ErrorListAutohide = value
            End Set
        End Property

        ''' <summary>
        ''' Like every settable property here, the setter only stores into M; any reaction to the
        ''' new value has to come from code that reads M._isExit.
        ''' </summary>
        Shared Property _isExit() As Boolean
            Get
                Return M._isExit
            End Get
            Set(ByVal value As Boolean)
                M._isExit = value
            End Set
        End Property

        Shared Property _progresspreference() As String
            Get
                Return M._progresspreference
            End Get
            Set(ByVal value As String)
                M._progresspreference = value
            End Set
        End Property

        Shared Property _showPipelineContent() As Boolean
            Get
                Return M._showPipelineContent
            End Get
            Set(ByVal value As Boolean)
                M._showPipelineContent = value
            End Set
        End Property

        Shared Property _xmlpath() As String
            Get
                Return M._xmlpath
            End Get
            Set(ByVal value As String)
                M._xmlpath = value
            End Set
        End Property

        ''' <summary>
        ''' activeIDE and debugControl are separate fields in M, so the editor held as active and
        ''' the one held for debugging can be different editors.
        ''' </summary>
        Shared Property activeIDE() As PSP.PSEditorControl
            Get
                Return M.activeIDE
            End Get
            Set(ByVal value As PSP.PSEditorControl)
                M.activeIDE = value
            End Set
        End Property

        Shared Property debugControl() As PSP.PSEditorControl
            Get
                Return M.debugControl
            End Get
            Set(ByVal value As PSP.PSEditorControl)
                M.debugControl = value
            End Set
        End Property

        Shared Property debugShouldExit() As Boolean
            Get
                Return M.debugShouldExit
            End Get
            Set(ByVal value As Boolean)
                M.debugShouldExit = value
            End Set
        End Property

        ''' <summary>
        ''' Typed as M.Enumdebugstate, so the constants of Enumdebugstate above can be assigned to
        ''' it and compared with it directly.
        ''' </summary>
        Shared Property debugState() As M.Enumdebugstate
            Get
                Return M.debugState
            End Get
            Set(ByVal value As M.Enumdebugstate)
                M.debugState = value
            End Set
        End Property

        Shared Property isVariablesDirty() As Boolean
            Get
                Return M.isVariablesDirty
            End Get
            Set(ByVal value As Boolean)
                M.isVariablesDirty = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only here: root-namespace code can read EngineState through this class but must
        ''' change it, if at all, through M.
        ''' </summary>
        Shared ReadOnly Property EngineState() As M.EngineStateMode
            Get
                Return M.EngineState
            End Get
        End Property

        Shared ReadOnly Property _filtertext() As String
            Get
                Return M._filtertext
            End Get
        End Property

        Shared ReadOnly Property _hostControl() As PSP.PlusHost
            Get
                Return M._hostControl
            End Get
        End Property

        ''' <summary>
        ''' The missing setter only stops the reference being replaced; the Collection returned is a
        ''' mutable reference type, so items can still be added or removed through it.
        ''' </summary>
        Shared ReadOnly Property _pipeline() As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            Get
                Return M._pipeline
            End Get
        End Property

        ''' <summary>
        ''' Gives root-namespace code the host object M holds, typed by its full namespace path
        ''' since the name PlusHost alone means the enclosing class here.
        ''' </summary>
        Shared ReadOnly Property pHost() As PSP.Components.PlusHost.ConsoleHost.PSPlusHost
            Get
                Return M.pHost
            End Get
        End Property

    End Class
End Class
