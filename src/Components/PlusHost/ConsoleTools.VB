#Region " Imports " 

Imports System.IO
Imports System.Xml
Imports System.Management
Imports System.Management.Automation
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports PSP.NativeAPI

#End Region

Namespace Components.PlusHost

    Friend Module main

#Region "Declarations"

        Public advancedResult As PSP.Components.CodeExpansion.ISenseResultWrapper
        Public advancedResultFuncDef As PSP.Components.EditorSnapin.FuncDef
        Public _debugSnapCursorposition As System.Management.Automation.Host.Coordinates
        Public _debugSnapBuffer As System.Management.Automation.Host.BufferCell(,)
        Public _hostControl As PSP.PlusHost

        Public _startPosition As System.Management.Automation.Host.Coordinates
        Public _endPosition As Integer
        Public _peekText As Integer

        Public _remainingSentence As String = ""
        Public isIsenseInitialized As Boolean = False

        Public isExternal As Boolean = False

        Public isReading As Boolean = False
        Public debugActive As Boolean = False
        Public _writeDebug As Boolean = False
        Public _writeDebugMode As Integer = 0
        Public _lastInput As String = ""
        Public _debugKind As Integer = 1
        Public _mowtemp As Boolean = False

        Friend Enum EngineStateMode
            Busy = 1
            InputLoop = 2
            MultiLoop = 3
            InputLoopWithoutTabexpansion = 4
        End Enum

        Friend Enum UIStateModes
            Idle = 1
            Console = 2
            Editor = 3
            ConsoleCompletionMode = 4

        End Enum


        Friend UIState As main.UIStateModes
        Friend EngineState As main.EngineStateMode

        Public QuickClose As Boolean = False

        Public Delegate Sub CloseUI()

        Public _isUpdatingConsoleProps As Boolean = False
        Public _lastline As String

        Public _isExit As Boolean = False
        Public _mainhandle As IntPtr

        Public _debugpreference As String = ""
        Public _progresspreference As String = ""

        Public Interface _UIBasic
            Sub ShowUI()
            Sub HideUI()
            Sub CloseUI()
        End Interface

        Public Delegate Sub _CloseMain()

        Public _threadID As Integer = 0
        Public _tabSize As Integer = 4

        Public _specialCharPressed As String = ""
        Public _useIntellisense As Boolean = False

        Public _changePos As Boolean = False

        Public _discardText As String = ""
        Public _xmlpath As String = ""
        Public _pipeline As System.Collections.ObjectModel.Collection(Of PSObject)

        Public _HistoryLocked As Boolean = False
        Public _continuePrompt As Boolean = False
        Public _isExecuting As Boolean = False

        Public _filtertext As String = "All Supported Files|*.txt;*.ps1;*.psm1;*.psd1;*.ps1xml;*.xml;*.htm;*.html;*.vb;*.cs;*.snippet;*.vbs;*.bat;*.cmd;*.sql|" & _
                                       "PowerShell Script|*.ps1|" & _
                                       "PowerShell Module|*.psm1|" & _
                                       "PowerShell Module Manifest|*.psd1|" & _
                                       "VBScript|*.vbs|" & _
                                       "Batch File|*.bat;*.cmd|" & _
                                       "Plain Text|*.txt|" & _
                                       "XML Document|*.xml|" & _
                                       "PowerShell Format File|*.ps1xml|" & _
                                       "HTML Document|*.htm;*.html|" & _
                                       "C# Code File|*.cs|" & _
                                       "VB.NET Code File|*.vb|" & _
                                       "Snippet|*.snippet|" & _
                                       "SQL Script|*.sql" & _
                                       "|All Files|*.*"
        Public _MOWDisabled As Boolean = False
        Public _MOWCurrentSetting As String = Nothing
        Public _mowactive As Boolean = False
        Public _cancelparseincomplete As Boolean = False
        Public _showPipelineContent As Boolean = False
        Public _reset As Boolean = False
        Public _isExternallyBusy As Integer = 0
        Public _focusblock As Boolean = False

        Public debugControl As PSP.PSEditorControl = Nothing
        Public activeIDE As PSP.PSEditorControl = Nothing
        Public preactiveIDE, maineditor As Object
        Public isHostVisible As Boolean

        Public _currentlocation As String = ""

        Public pipeCmd As String = ""
        Public pipeData As String = ""
        Public pipeCmdLine1 As String = ""
        Public pipeCmdLine2 As String = ""
        Public pipeLastWord As String = ""

        Public pipeMulti As Boolean
      
        Public ListVar As System.Collections.ObjectModel.Collection(Of PSObject)

        Public pulseobject As New Object

        Public currentexecutor As PSP.RalleNix.PowerShell.PSPlusExec
        Public pHost As ConsoleHost.PSPlusHost
        Public pipeResult As System.Collections.ObjectModel.Collection(Of PSObject)
        Public pipeResultString() As String
        Public pipeResultDict As Dictionary(Of String, IntellisenseItem)

        Public pipeInputObject As PSObject
        Public pMainExec As PSP.RalleNix.PowerShell.PSPlusExec
        Public pipeExecutor As PSP.RalleNix.PowerShell.PSPlusExec

        Public dummy As PSP.RalleNix.PowerShell.PSPlusExec

        Public pipeFlags As EnumPipeFlags = EnumPipeFlags.ExecHidden

        Public systemvars As SortedList(Of String, String)
        Public imageindex As Integer

        Public lastHighlightedLine As Integer = -1

        Public debugState As Enumdebugstate = Enumdebugstate.inactive

        Public IIState As Boolean = False
        Public pulsebackobject As New Object()
        Public privateLock As New Object()
        Public Enum EnumPipeFlags
            ExecPublicly = 1
            ExecPubliclyWithoutEcho = 2
            ExecHidden = 3
            ExecAsString = 4
            ExecHiddenEvent = 5
        End Enum

        <DoNotObfuscate()> _
        Public Enum Enumdebugstate
            inactive = 1
            active = 2
            suspended = 3
            ondemand = 4
        End Enum
        Public nestLevel As Integer = 0
        Public debugShouldExit As Boolean = False
        Public lastBreakLine As Integer = -1
        Public isOnDemandDebug As Boolean = False
        <DoNotObfuscate()> _
        Public Enum onDemandDebugActionEnum
            none = 0
            ActionRequired = 1
            ActionCompleted = 2
        End Enum
        Public onDemandDebugAction As onDemandDebugActionEnum = onDemandDebugActionEnum.none
        Public onDemandFuncName As String = ""
        Public onDemandDebugActionCmd As String = ""

        Public isAdmin As Boolean = False
        Public propertySortedList As New SortedList(Of String, Object)
        Public varmonitor As New SortedList(Of String, Integer)

        Public varchanger As New SortedList(Of String, String)
        Public isVariablesDirty As Boolean = False
        Public ErrorListAutohide As Boolean = False


#End Region

        Function FontSize() As Size
            Dim csbi As New Native.CONSOLE_FONT_INFO
            Dim fci As Native.Coord
            Dim hStdout As IntPtr = Native.GetStdHandle(Native.StdHandle.OutputHandle)
            Native.GetCurrentConsoleFont(hStdout, False, csbi)
            fci = Native.GetConsoleFontSize(hStdout, csbi.nFont)
            Dim sz As New Size(fci.X, fci.Y)
            Return sz
        End Function

        Private Sub OutputChar(ByVal c As Char)
            Dim count As Integer
            Dim hStdin As IntPtr = Native.GetStdHandle(Native.StdHandle.InputHandle)
            Dim keyevent As New Native.KEY_INPUT_RECORD
            keyevent.bKeyDown = True
            keyevent.wRepeatCount = 1
            keyevent.wVirtualKeyCode = 0
            keyevent.wVirtualScanCode = 0
            keyevent.UnicodeChar = c
            keyevent.dwControlKeyState = 0
            Native.WriteConsoleInput(hStdin, keyevent, 1, count)

            keyevent.bKeyDown = False
            Native.WriteConsoleInput(hStdin, keyevent, 1, count)
        End Sub


        Friend Sub RunCommand(ByVal command As String)
            For Each c As Char In command
                OutputChar(c)
            Next
            OutputChar(ControlChars.Cr)
        End Sub


    End Module

End Namespace

Friend Class BlankBorder
    Inherits ActiproSoftware.Drawing.Border

    Public Overrides Function Clone() As ActiproSoftware.Drawing.Border
        Return Nothing
    End Function

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal sides As ActiproSoftware.Drawing.Sides)
    End Sub

    Public Overrides Function GetBorderWidth() As Integer
        Return 0
    End Function

    Public Overrides Function GetPrimaryColor() As System.Drawing.Color
        Return System.Drawing.Color.Azure
    End Function

End Class
