' Exposes console and main-window settings to scripts as properties and methods, forwarding each
' one to System.Console, to the main form in GlobalVars._mainapp, or to that form's ct member. The
' cursor-size and opacity setters check their ranges and throw before anything changes. The
' transcript methods go through PSPlusHost.theConsoleHost. StartTranscript refuses to run while a
' transcript is active, so StopTranscript must be called between two starts.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports PSP.Components.PlusHost.ConsoleHost
Imports PSP.ClientObjects
Imports PSP.ST.Components
Namespace ClientObjects
    Friend Class PSPConsole
#Region "Properties"
        ''' <summary>
        ''' Reads and writes System.Console.CursorSize directly. The setter accepts 1 to 100
        ''' inclusive, so 0 or 101 throws a general Exception and leaves the cursor as it was.
        ''' </summary>
        <Description("Gets or sets a property that determines the Console cursor size, 1 [smallest] to 100 [largest]).")> _
Public Property CursorSize() As Integer
            Get
                Return System.Console.CursorSize
            End Get
            Set(ByVal value As Integer)
                If value >= 1 And value <= 100 Then
                    System.Console.CursorSize = value
                Else
                    Throw New System.Exception("Invalid setting. Specify a value between 1 and 100.")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read-only: the value comes from ct.GetFontFamily, and there is no setter to change it
        ''' here.
        ''' </summary>
        <Description("Gets or sets a property that temporarily changes the Console font family.")> _
       Public ReadOnly Property FontFace() As String
            Get
                Return GlobalVars._mainapp.ct.GetFontFamily
            End Get
        End Property
        ''' <summary>
        ''' The getter reads from ct, but the setter goes through the main form's SetFontSize, so
        ''' any range check or redraw is left to that method.
        ''' </summary>
        <Description("Gets or sets a property that temporarily changes the Console font size.")> _
        Public Property FontSize() As Integer
            Get
                Return GlobalVars._mainapp.ct.GetFontSize
            End Get
            Set(ByVal value As Integer)
                GlobalVars._mainapp.SetFontSize(value)
            End Set
        End Property
        ''' <summary>
        ''' Backing store for LastPipeResult. The getter hands out the collection reference itself,
        ''' so callers see and can change the same collection.
        ''' </summary>
        Private _piperesult As Collection(Of PSObject)
        <Description("Gets a property that contains a pipeline result.")> _
Public ReadOnly Property LastPipeResult() As Collection(Of PSObject)
            Get
                Return _piperesult
            End Get
        End Property
        ''' <summary>
        ''' MiniMode is derived from the main form's ControlBox: a hidden control box counts as
        ''' MiniMode on.
        ''' </summary>
        <Description("Gets or sets a property that turns MiniMode on or off.")> _
Public ReadOnly Property MiniMode() As Boolean
            Get
                Return Not GlobalVars._mainapp.ControlBox
            End Get
        End Property
        ''' <summary>
        ''' The getter reads the form's Opacity, while the setter calls MyOpacity only after
        ''' checking 0.1 to 1 inclusive. For example, 0.05 throws, while 0.1 and 1 are both
        ''' accepted.
        ''' </summary>
        <Description("Gets or sets a property that determines the opacity level of PowerShellPlus (.1 to 1).")> _
        Public Property Opacity() As Double
            Get
                Return GlobalVars._mainapp.Opacity
            End Get
            Set(ByVal value As Double)
                If value >= 0.1 And value <= 1 Then
                    GlobalVars._mainapp.MyOpacity(value)
                Else
                    Throw New System.Exception("Invalid setting. Specify a value between .1 and 1.")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Setting False writes False to ct.QuickEditMode whatever its current state, and setting
        ''' True writes True, so the property ends up equal to the value given.
        ''' </summary>
        <Description("Gets or sets a property that turns the Console QuickEdit mode on or off.")> _
       Public Property QuickEditMode() As Boolean
            Get
                Return GlobalVars._mainapp.ct.QuickEditMode
            End Get
            Set(ByVal value As Boolean)
                If value = False Then
                    If GlobalVars._mainapp.ct.QuickEditMode Then
                        GlobalVars._mainapp.ct.QuickEditMode = False
                    Else
                        GlobalVars._mainapp.ct.QuickEditMode = False
                    End If
                Else
                    GlobalVars._mainapp.ct.QuickEditMode = True
                End If
            End Set
        End Property
#End Region

#Region "Console Methods"
        ''' <summary>
        ''' Writes the text returned by ct.GetHardcopy, called with an empty argument, to the file
        ''' at path.
        ''' </summary>
        <Description("Create an HTML output file for the current contents of Console buffer.")> _
Public Sub CreateHTMLHardcopy(ByVal path As String)
            Dim sw As System.IO.StreamWriter
            ' The single-argument StreamWriter constructor replaces any existing file at path
            ' rather than appending to it.
            sw = New System.IO.StreamWriter(path)
            sw.Write(GlobalVars._mainapp.ct.GetHardcopy(""))
            sw.Close()
        End Sub

        ''' <summary>
        ''' Picks the transcript file, checks that its folder exists, then starts transcribing
        ''' through the console host.
        ''' </summary>
        <Description("Start a PowerShellPlus Console transcript file.")> _
Public Sub StartTranscript(ByVal filepath As String, ByVal append As Boolean)
            ' A second start while transcribing throws, so the active transcript must be stopped
            ' first.
            If PSPlusHost.theConsoleHost.IsTranscribing Then
                Throw New System.Exception("Transcribing is currently on. Call $psplus.Console.StopTranscript() before calling this method.")
            End If

            ' A stored GlobalVars.TranscriptPath, when set, replaces the filepath argument in both
            ' modes. Only when it is unset does an empty filepath get a default under My
            ' Documents.
            If append Then
                ' In append mode the default name is fixed, so repeated appending starts all write
                ' to the same PowerShell_transcript.txt.
                If GlobalVars.TranscriptPath Is Nothing Or GlobalVars.TranscriptPath = "" Then
                    If filepath = "" Then
                        filepath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PowerShell_transcript.txt"
                    End If
                Else
                    filepath = GlobalVars.TranscriptPath
                End If

            Else
                If GlobalVars.TranscriptPath Is Nothing Or GlobalVars.TranscriptPath = "" Then
                    If filepath = "" Then
                        ' Without append, the default name gets a stamp of year, month, day, hour,
                        ' minute and second: PowerShell_transcript, then 14 digits, then .txt.
                        ' Each new transcript therefore gets its own file.
                        filepath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PowerShell_transcript" & String.Format("{0:yyyy}{0:MM}{0:dd}{0:hh}{0:mm}{0:ss}", Now) & ".txt"
                    End If
                Else
                    filepath = GlobalVars.TranscriptPath
                End If

            End If

            ' Only the folder is checked here, not the file. A missing folder throws, naming that
            ' folder in the message.
            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(filepath)) Then
                PSPlusHost.theConsoleHost.StartTranscribing(filepath, append)
            Else
                Throw New System.Exception("Invalid argument: Directory '" & System.IO.Path.GetDirectoryName(filepath) & "' does not exist. Specify a valid directory in the filepath parameter.")
            End If
        End Sub

        <Description("Stop a PowerShellPlus Console transcript file.")> _
        Public Sub StopTranscript()
            ' Forwards straight to the host, with no IsTranscribing check like the one in
            ' StartTranscript.
            PSPlusHost.theConsoleHost.StopTranscribing()
        End Sub
#End Region
        Public Delegate Sub _ButtonItemEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Delegate Sub _InvokeCall()
        Public Delegate Sub _InvokeCall1(ByVal path As String)
        Public Delegate Sub _MiniModeOff()
        Public Delegate Sub _MiniModeOn()
        Public Delegate Sub _SetFontFace(ByVal name As String)

    End Class
End Namespace
