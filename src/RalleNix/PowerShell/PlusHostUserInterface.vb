Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Text
Imports System.Threading
Imports PSP.Components.PlusHost
Imports PSP.Components.PlusHost.ConsoleHost
Imports PSP.NativeAPI
Imports ConsoleView = PSP.ST.Components.ConsoleControl

Namespace RalleNix.PowerShell
    ''' <summary>
    ''' The host's user interface on the program's console control: coloured output, the prompt's
    ''' line editor (history, tab completion, requests of the PlusHost component), and the
    ''' prompts scripts ask for.
    ''' </summary>
    Friend Class PlusHostUserInterface
        Inherits PSHostUserInterface

        ''' <summary>
        ''' The program's last-word finder (Components.CodeExpansion), reached under this name.
        ''' </summary>
        Friend Class LastWordFinder
            Inherits Components.CodeExpansion.CodeExpansion.LastWordFinder
            ''' <summary>
            ''' Forwards the sentence to the base finder unchanged; FindLastWord, used by
            ''' GetMatches, then works on that text.
            ''' </summary>
            Friend Sub New(ByVal sentence As String)
                MyBase.New(sentence)
            End Sub
        End Class

        ''' <summary>
        ''' The host that receives every written string through Record and serves PlusHost requests
        ''' from the Tab key.
        ''' </summary>
        Private ReadOnly _host As PSPlusHost
        Private ReadOnly _rawUI As New PsPlusRawUserInterface
        ''' <summary>
        ''' Command lines entered at the prompt, oldest first; only non-empty lines read with an
        ''' exec are added, so Read-Host answers never appear in Up/Down history.
        ''' </summary>
        Private ReadOnly _history As New List(Of String)
        ''' <summary>
        ''' The window title saved by the first WriteProgress call; Nothing whenever no progress
        ''' message is showing.
        ''' </summary>
        Private _title As String

        Friend Sub New(ByVal host As PSPlusHost)
            _host = host
        End Sub

        ''' <summary>
        ''' Every access calls AllocConsole before returning the current console control, so callers
        ''' never hold a console reference of their own.
        ''' </summary>
        Private ReadOnly Property Con() As ConsoleView
            Get
                Native.AllocConsole()
                Return ConsoleView.Current
            End Get
        End Property

        Public Overrides ReadOnly Property RawUI() As PSHostRawUserInterface
            Get
                Return _rawUI
            End Get
        End Property

#Region "Output"

        Public Overrides Sub Write(ByVal value As String)
            Write(_rawUI.ForegroundColor, _rawUI.BackgroundColor, value)
        End Sub

        Public Overrides Sub Write(ByVal foregroundColor As ConsoleColor, ByVal backgroundColor As ConsoleColor, ByVal value As String)
            ' A Nothing value writes and records nothing; any other string is drawn in the given
            ' colours and then passed to _host.Record.
            If value Is Nothing Then Return
            Con.Write(value, foregroundColor, backgroundColor)
            _host.Record(value)
        End Sub

        Public Overrides Sub WriteLine(ByVal value As String)
            ' Appends CRLF and goes through the default-colour Write, so the line is recorded like
            ' any other output.
            Write(value & vbCrLf)
        End Sub

        Public Overrides Sub WriteErrorLine(ByVal value As String)
            WriteLine(ConsoleColor.Red, _rawUI.BackgroundColor, value)
        End Sub

        Public Overrides Sub WriteDebugLine(ByVal message As String)
            WriteLine(ConsoleColor.Yellow, _rawUI.BackgroundColor, "DEBUG: " & message)
        End Sub

        Public Overrides Sub WriteVerboseLine(ByVal message As String)
            WriteLine(ConsoleColor.Yellow, _rawUI.BackgroundColor, "VERBOSE: " & message)
        End Sub

        Public Overrides Sub WriteWarningLine(ByVal message As String)
            WriteLine(ConsoleColor.Yellow, _rawUI.BackgroundColor, "WARNING: " & message)
        End Sub

        ''' <summary>
        ''' Progress shows in the console title; the title comes back when the activity completes.
        ''' </summary>
        Public Overrides Sub WriteProgress(ByVal sourceId As Long, ByVal record As ProgressRecord)
            ' Saved only once, so several progress records in a row restore the original title
            ' rather than an earlier progress text.
            If _title Is Nothing Then _title = _rawUI.WindowTitle
            If record.RecordType = ProgressRecordType.Completed Then
                ClearLastMsg()
            Else
                ' A negative PercentComplete leaves the percentage off; for example Activity
                ' "Copy", status "file 3" and 40 give "Copy: file 3 (40%)".
                _rawUI.WindowTitle = record.Activity & ": " & record.StatusDescription & If(record.PercentComplete >= 0, " (" & record.PercentComplete & "%)", "")
            End If
        End Sub

        ''' <summary>
        ''' Removes the last progress message.
        ''' </summary>
        Friend Sub ClearLastMsg()
            ' Without a saved title there is nothing to restore, so a Completed record with no
            ' earlier progress leaves the title alone.
            If _title Is Nothing Then Return
            _rawUI.WindowTitle = _title
            _title = Nothing
        End Sub

        ''' <summary>
        ''' Erases the character before the cursor, but not before start.
        ''' </summary>
        Friend Sub WriteBackSpace(ByVal start As Coordinates)
            Dim c As Coordinates = _rawUI.CursorPosition
            ' Stops at start so the prompt text before the input cannot be erased.
            If c.Y < start.Y OrElse (c.Y = start.Y AndAlso c.X <= start.X) Then Return
            ' At column 0 the cursor wraps to the last column of the row above; with width 80,
            ' (0,7) becomes (79,6).
            c = If(c.X > 0, New Coordinates(c.X - 1, c.Y), New Coordinates(_rawUI.BufferSize.Width - 1, c.Y - 1))
            _rawUI.CursorPosition = c
            ' Writing the blank moves the cursor forward, so the position is set again afterwards
            ' to leave the cursor on the erased cell.
            Write(" ")
            _rawUI.CursorPosition = c
        End Sub

#End Region

#Region "Input"

        ''' <summary>
        ''' Shows the prompt and reads the command line. While it waits the engine is in its input
        ''' loop; Nothing means the line was dropped (Ctrl+C).
        ''' </summary>
        Friend Function ReadCommandLine(ByVal exec As PSPlusExec, ByVal prompt As String) As String
            Write(prompt)
            ' The state change, idleEvent and the pulse on pulseobject tell other threads waiting
            ' on main that the engine now waits for input.
            main.EngineState = main.EngineStateMode.InputLoop
            GlobalVars.idleEvent.Set()
            SyncLock main.pulseobject
                Monitor.PulseAll(main.pulseobject)
            End SyncLock
            If main._hostControl IsNot Nothing Then main._hostControl._onInputLoop(exec)
            ' The Finally clause restores Busy and clears idleEvent even when EditLine throws, so
            ' no thread goes on seeing an idle engine.
            Try
                Return EditLine(exec, prompt, Nothing)
            Finally
                GlobalVars.idleEvent.Reset()
                main.EngineState = main.EngineStateMode.Busy
            End Try
        End Function

        ''' <summary>
        ''' A line a script asks for (Read-Host). Ctrl+C or the stop request ends the script.
        ''' </summary>
        Public Overrides Function ReadLine() As String
            Return ReadInput(Nothing)
        End Function

        Public Overrides Function ReadLineAsSecureString() As Security.SecureString
            Dim s As New Security.SecureString
            ' ReadInput throws on Ctrl+C before this loop runs, so no partial SecureString is
            ' returned.
            For Each c As Char In ReadInput("*")
                s.AppendChar(c)
            Next
            Return s
        End Function

        Private Function ReadInput(ByVal mask As String) As String
            ' The caller's engine state is saved and put back in Finally, so a Read-Host inside a
            ' running script returns to whatever state it had before.
            Dim state As main.EngineStateMode = main.EngineState
            main.isReading = True
            main.EngineState = main.EngineStateMode.InputLoopWithoutTabexpansion
            Try
                Dim s As String = EditLine(Nothing, "", mask)
                ' A dropped line becomes PipelineStoppedException, which ends the running pipeline
                ' instead of giving the script an empty answer.
                If s Is Nothing Then Throw New PipelineStoppedException()
                Return s
            Finally
                main.isReading = False
                main.EngineState = state
            End Try
        End Function

        ''' <summary>
        ''' The line editor. Keys: characters insert (or overwrite without Insert mode), Backspace,
        ''' Delete, Left, Right, Home, End, Escape clears, Up/Down history, Insert toggles the mode,
        ''' Enter ends, Ctrl+C drops the line. Tab completes, or serves main.pipeCmd when the
        ''' PlusHost component woke the loop (its space-Left-Tab wake-up leaves no trace).
        ''' exec is Nothing for script input, which has no history or completion.
        ''' </summary>
        Private Function EditLine(ByVal exec As PSPlusExec, ByVal prompt As String, ByVal mask As String) As String
            ' pos is the caret index in line; shown is how many characters the last Render drew,
            ' used to blank leftovers when the line gets shorter.
            Dim line As New StringBuilder
            Dim pos, shown As Integer
            Dim start As Coordinates = _rawUI.CursorPosition
            ' hist starts one past the newest entry, so the first Up shows the last command; with
            ' 3 entries hist is 3 and Up gives index 2.
            Dim hist As Integer = _history.Count
            Dim afterSpace, injected As Boolean
            Dim matches As String() = Nothing
            Dim matchIndex, matchStart As Integer
            Dim matchRest As String = ""
            ' _startPosition is published only for command lines, and is refreshed after every
            ' Render because start can move when the buffer scrolls.
            If exec IsNot Nothing Then main._startPosition = start
            Do
                Dim k As KeyInfo = Con.ReadKey()
                Dim keepMatches As Boolean = False
                Select Case k.VirtualKeyCode
                    Case Keys.Enter
                        ' The caret is moved to the end before the final Render so the CRLF is
                        ' written after the whole line, not in the middle of it.
                        pos = line.Length
                        Render(line, pos, start, shown, mask)
                        ' Masked input is never passed to Record, so passwords stay out of the
                        ' recorded output.
                        If mask Is Nothing Then _host.Record(line.ToString)
                        Write(vbCrLf)
                        If exec IsNot Nothing AndAlso line.Length > 0 Then _history.Add(line.ToString)
                        Return line.ToString
                    Case Keys.Escape
                        ' Clearing the text is enough: Render blanks the old characters because
                        ' shown still holds their count.
                        line.Length = 0
                        pos = 0
                    Case Keys.Back
                        If pos > 0 Then
                            line.Remove(pos - 1, 1)
                            pos -= 1
                        End If
                    Case Keys.Delete
                        If pos < line.Length Then line.Remove(pos, 1)
                    Case Keys.Left
                        If pos > 0 Then pos -= 1
                    Case Keys.Right
                        If pos < line.Length Then pos += 1
                    Case Keys.Home
                        pos = 0
                    Case Keys.End
                        pos = line.Length
                    Case Keys.Up, Keys.Down
                        If exec IsNot Nothing AndAlso _history.Count > 0 Then
                            ' Clamped to the history range; Down on the newest entry stays there,
                            ' and the text typed before pressing Up is not brought back.
                            hist = Math.Max(0, Math.Min(_history.Count - 1, hist + If(k.VirtualKeyCode = Keys.Up, -1, 1)))
                            line.Length = 0
                            line.Append(_history(hist))
                            pos = line.Length
                        End If
                    Case Keys.Insert
                        ' ConsoleMode is module state, so the Insert/overwrite choice carries over
                        ' to later reads.
                        ConsoleControl.ConsoleMode = ConsoleControl.ConsoleMode Xor Native.ConsoleModes.Insert
                    Case Keys.Tab
                        ' After space then Left the caret sits just before the space the wake-up
                        ' typed, so removing line(pos) takes that space out again.
                        If injected AndAlso pos < line.Length AndAlso line(pos) = " "c Then line.Remove(pos, 1)
                        ' Script input (exec Nothing) ignores Tab completely.
                        If exec Is Nothing Then
                        ElseIf main.pipeCmd <> "" Then
                            ' This branch echoes the request: the finished line is drawn, the
                            ' request served, and a fresh prompt written with start,
                            ' _startPosition and shown reset for the new line; the Else branch
                            ' serves without touching the screen.
                            If Not main.pipeCmd.StartsWith("__") AndAlso main.pipeFlags <= main.EnumPipeFlags.ExecPubliclyWithoutEcho Then
                                Render(line, line.Length, start, shown, mask)
                                Write(vbCrLf)
                                ' The request gets the text before the caret and the text after it
                                ' as two separate strings.
                                _host.ServeRequest(exec, line.ToString(0, pos), line.ToString.Substring(pos))
                                Write(prompt)
                                start = _rawUI.CursorPosition
                                main._startPosition = start
                                shown = 0
                            Else
                                _host.ServeRequest(exec, line.ToString(0, pos), line.ToString.Substring(pos))
                            End If
                            ' Serving may have changed the engine state, so it is set back to the
                            ' input loop before the next key is read.
                            main.EngineState = main.EngineStateMode.InputLoop
                        Else
                            Dim value As String = Nothing
                            If matches IsNot Nothing Then
                                ' Repeated Tab steps through the kept list; Shift adds Length-1,
                                ' which steps back: with 3 matches, index 0 goes to 2.
                                matchIndex = (matchIndex + If((k.ControlKeyState And ControlKeyStates.ShiftPressed) <> 0, matches.Length - 1, 1)) Mod matches.Length
                                value = matches(matchIndex)
                            Else
                                Dim lastWord As String = ""
                                matches = GetMatches(exec, line.ToString(0, pos), lastWord)
                                matchIndex = 0
                                ' The word being completed starts lastWord.Length before the
                                ' caret; with pos 9 and lastWord "Get-Ch" it starts at 3.
                                matchStart = pos - lastWord.Length
                                matchRest = line.ToString.Substring(pos)
                                ' The popup path sets matches to Nothing, so the next Tab asks for
                                ' completions again instead of cycling.
                                If matches IsNot Nothing AndAlso main._useIntellisense AndAlso main._hostControl IsNot Nothing Then
                                    value = ShowPopup(matches, lastWord)
                                    ' shown grows by the chosen text's length, so the next Render
                                    ' blanks that many extra cells past the line.
                                    shown += If(value, "").Length
                                    matches = Nothing
                                ElseIf matches IsNot Nothing Then
                                    value = matches(0)
                                End If
                            End If
                            If value IsNot Nothing Then
                                ' The line is cut at matchStart, the completion added with the
                                ' caret after it, then the text that followed the caret is put
                                ' back.
                                line.Length = matchStart
                                line.Append(value)
                                pos = line.Length
                                line.Append(matchRest)
                            End If
                            keepMatches = (matches IsNot Nothing)
                        End If
                    Case Else
                        ' Either control character ends the read: the line is drawn in full, a
                        ' newline written, and Nothing returned to the caller.
                        If k.Character = ChrW(3) OrElse k.Character = ChrW(5) Then
                            Render(line, line.Length, start, shown, mask)
                            Write(vbCrLf)
                            Return Nothing
                        End If
                        ' Other control characters below space are ignored.
                        If k.Character >= " "c Then
                            ' In overwrite mode the character under the caret is removed first; at
                            ' the end of the line it simply appends.
                            If (ConsoleControl.ConsoleMode And Native.ConsoleModes.Insert) = 0 AndAlso pos < line.Length Then line.Remove(pos, 1)
                            line.Insert(pos, k.Character)
                            pos += 1
                        End If
                End Select
                ' injected is True only when this key is Left directly after a space key, which is
                ' what the Tab case looks for.
                injected = afterSpace AndAlso k.VirtualKeyCode = Keys.Left
                afterSpace = (k.Character = " "c)
                If Not keepMatches Then matches = Nothing
                Render(line, pos, start, shown, mask)
                If exec IsNot Nothing Then main._startPosition = start
            Loop
        End Function

        ''' <summary>
        ''' Draws the line from start, blanks what is left of a longer earlier drawing, and puts
        ''' the cursor at pos. start moves up when the buffer scrolled while drawing.
        ''' </summary>
        Private Sub Render(ByVal line As StringBuilder, ByVal pos As Integer, ByRef start As Coordinates, ByRef shown As Integer, ByVal mask As String)
            ' A mask draws one mask character per input character, so the screen never shows the
            ' real text.
            Dim text As String = If(mask Is Nothing, line.ToString, New String(mask(0), line.Length))
            Dim width As Integer = _rawUI.BufferSize.Width
            ' Extra blanks cover the tail of a longer earlier drawing; shown 10 and text 6 gives 4
            ' blanks.
            Dim drawn As String = text & New String(" "c, Math.Max(0, shown - text.Length))
            _rawUI.CursorPosition = start
            Con.Write(drawn, _rawUI.ForegroundColor, _rawUI.BackgroundColor)
            shown = text.Length
            Dim expected As Integer = start.Y * width + start.X + drawn.Length
            Dim actual As Coordinates = _rawUI.CursorPosition
            ' If the buffer scrolled, the cursor ends up rows above where it would be; with width
            ' 80, start (10,5) and 100 cells drawn, expected is 510, but actual (30,5) is 430, so
            ' start moves up 80\80 = 1 row to (10,4).
            start = New Coordinates(start.X, start.Y - (expected - (actual.Y * width + actual.X)) \ width)
            ' The caret is placed by linear cell count from start, so it wraps across rows; pos 75
            ' from (10,4) at width 80 gives (5,5).
            Dim p As Integer = start.Y * width + start.X + pos
            _rawUI.CursorPosition = New Coordinates(p Mod width, p \ width)
        End Sub

        ''' <summary>
        ''' Completions for the text before the caret: a listener of PlusHost.overrideTabCompletion
        ''' may supply them, otherwise GenerateMatchSet does. lastWord receives the word they
        ''' replace.
        ''' </summary>
        Private Function GetMatches(ByVal exec As PSPlusExec, ByVal before As String, ByRef lastWord As String) As String()
            ' A pending special character takes the place of Tab as the trigger and is cleared
            ' here, so it applies to one completion only.
            Dim trigger As String = If(main._specialCharPressed = "", vbTab, main._specialCharPressed)
            main._specialCharPressed = ""
            Dim index As Integer
            Dim quote As String = ""
            lastWord = New LastWordFinder(before).FindLastWord(index, quote)
            Dim matchset As String() = Nothing
            Dim addQuotes As Boolean
            Dim matchtype As PSP.PlusHost.matchsettype
            ' A listener that returns True owns the result; its pipeLastWord, when set, replaces
            ' the word found here.
            If main._hostControl IsNot Nothing AndAlso main._hostControl._onTabCompletion(trigger, before, exec, addQuotes, matchset, matchtype) Then
                If main.pipeLastWord <> "" Then lastWord = main.pipeLastWord
            ElseIf trigger = vbTab Then
                ' Only Tab falls back to the built-in set; a special character with no listener
                ' gives no matches. index 0 marks completing at the start of the line.
                matchset = GenerateMatchSet(before, lastWord, exec, CultureInfo.CurrentCulture, index = 0, addQuotes)
            End If
            ' A lastWord longer than the text would make matchStart negative in EditLine, so that
            ' case counts as no matches.
            If matchset Is Nothing OrElse matchset.Length = 0 OrElse lastWord.Length > before.Length Then Return Nothing
            Return matchset
        End Function

        ''' <summary>
        ''' The IntelliSense list under the cursor; returns the chosen text or Nothing.
        ''' </summary>
        Private Function ShowPopup(ByVal matches As String(), ByVal lastWord As String) As String
            ' Typed on to Enter before the list could show: the line stands as typed.
            If Con.EnterPending Then Return Nothing
            ' Shown on the console's own thread: a second thread's list hangs under Mono.
            If Con.InvokeRequired Then Return CStr(Con.Invoke(New Func(Of String)(Function() ShowPopup(matches, lastWord))))
            Dim face As String = "Tahoma"
            Dim size As Integer = 8
            ' Tahoma 8 is used only if GetFontInformation leaves its ByRef arguments unchanged.
            main._hostControl.GetFontInformation(face, size)
            Using menu As New contextmenuContainer(face, size)
                For Each m As String In matches
                    menu.Add(m)
                Next
                menu.SetPrefix(lastWord)
                menu.InitialLocation = _rawUI.CursorPosition
                menu.SetAnchor(_rawUI.CursorPosition)
                Dim c As System.Drawing.Point = Con.CursorPosition
                menu.SetPositionForConsole(Native.GetWindowLocation(Native.GetConsoleWindow), c.X, c.Y - Con.WindowTop, Native.GetCurrentFontSize)
                ' Keys typed while the list was made go into it: taken now, as the list empties the
                ' console's input when it opens.
                Dim typed As String = main._hostControl.GetTypedText()
                ' The typed text is handed to the list when it opens through the ByRef argument.
                AddHandler menu.onContextOpened, Sub(ByRef info As String) info = typed
                Dim result As DialogResult = menu.ShowDialog()
                ' Without a window manager the focus does not return to the console by itself.
                Con.p1.Focus()
                If result <> DialogResult.OK Then Return Nothing
                ' The list's extra character is appended to the chosen value.
                Return menu.SelectedValue & menu.addchar
            End Using
        End Function

#End Region

#Region "Prompts"

        Public Overrides Function Prompt(ByVal caption As String, ByVal message As String, ByVal descriptions As Collection(Of FieldDescription)) As Dictionary(Of String, PSObject)
            WriteCaption(caption, message)
            Dim results As New Dictionary(Of String, PSObject)
            For Each fd As FieldDescription In descriptions
                ' The label is preferred and the field name used when it is empty; results are
                ' keyed by Name, so a repeated name keeps the last answer.
                Write(If(fd.Label <> "", fd.Label, fd.Name) & ": ")
                ' Fields typed SecureString are read masked; every other field comes back as a
                ' plain string in a PSObject.
                If fd.ParameterTypeName = "SecureString" Then
                    results(fd.Name) = New PSObject(ReadLineAsSecureString())
                Else
                    results(fd.Name) = New PSObject(ReadLine())
                End If
            Next
            Return results
        End Function

        ''' <summary>
        ''' Lists the choices as "[hotkey] label"; an empty answer takes the default.
        ''' </summary>
        Public Overrides Function PromptForChoice(ByVal caption As String, ByVal message As String, ByVal choices As Collection(Of ChoiceDescription), ByVal defaultChoice As Integer) As Integer
            WriteCaption(caption, message)
            Dim keys As New List(Of String)
            Dim sb As New StringBuilder
            For i As Integer = 0 To choices.Count - 1
                Dim label As String = choices(i).Label
                Dim amp As Integer = label.IndexOf("&"c)
                ' The hotkey is the character after "&"; with no "&", or one at the end, the whole
                ' label is the key, so "&Yes" gives "Y" and "No" gives "NO".
                keys.Add(If(amp >= 0 AndAlso amp < label.Length - 1, label.Substring(amp + 1, 1), label).ToUpper)
                sb.AppendFormat("[{0}] {1}  ", keys(i), label.Replace("&", ""))
            Next
            If defaultChoice >= 0 Then sb.AppendFormat("(default is ""{0}""): ", keys(defaultChoice))
            ' Asks again until the answer matches; with no default, an empty answer just repeats
            ' the question.
            Do
                Write(sb.ToString)
                Dim answer As String = ReadLine().Trim.ToUpper
                If answer = "" AndAlso defaultChoice >= 0 Then Return defaultChoice
                For i As Integer = 0 To choices.Count - 1
                    ' The answer may be the hotkey or the full label without "&", compared in
                    ' upper case.
                    If answer = keys(i) OrElse answer = choices(i).Label.Replace("&", "").ToUpper Then Return i
                Next
            Loop
        End Function

        Public Overrides Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String) As PSCredential
            Return PromptForCredential(caption, message, userName, targetName, PSCredentialTypes.Default, PSCredentialUIOptions.Default)
        End Function

        Public Overrides Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String, ByVal allowedCredentialTypes As PSCredentialTypes, ByVal options As PSCredentialUIOptions) As PSCredential
            WriteCaption(caption, message)
            ' The user name is asked for only when none was given; the password is always read
            ' masked.
            If String.IsNullOrEmpty(userName) Then
                Write("User: ")
                userName = ReadLine()
            End If
            Write("Password for user " & userName & ": ")
            Return New PSCredential(userName, ReadLineAsSecureString())
        End Function

        Private Sub WriteCaption(ByVal caption As String, ByVal message As String)
            If Not String.IsNullOrEmpty(caption) Then WriteLine(caption)
            If Not String.IsNullOrEmpty(message) Then WriteLine(message)
        End Sub

#End Region

#Region "Completion sets"

        ''' <summary>
        ''' Completions from PowerShell's TabExpansion2 for the end of line, each given as the
        ''' text that replaces lastWord. types limits them to those result types.
        ''' </summary>
        Private Shared Function Complete(ByVal exec As PSPlusExec, ByVal line As String, ByVal lastWord As String, ByVal ParamArray types As String()) As String()
            ' With no exec there is no session to ask, so script input gets no completions.
            If exec Is Nothing Then Return Nothing
            Dim quoted As New List(Of String)
            For Each t As String In types
                quoted.Add(Quote(t))
            Next
            ' $s is where lastWord starts; when TabExpansion2 replaces from a later index, the
            ' text between is prefixed so every result replaces exactly lastWord. For "$x.Le" with
            ' lastWord "$x.Le", "Length" comes back as "$x.Length". An empty $t lets every result
            ' type through.
            Dim script As String = "& { $l = " & Quote(line) & "; $s = $l.Length - " & lastWord.Length & "; $t = @(" & String.Join(",", quoted.ToArray) & ")" & vbLf & _
                "$c = TabExpansion2 -inputScript $l -cursorColumn $l.Length" & vbLf & _
                "foreach ($m in $c.CompletionMatches) { if ($t.Count -eq 0 -or $t -contains [string]$m.ResultType) { if ($c.ReplacementIndex -ge $s) { $l.Substring($s, $c.ReplacementIndex - $s) + $m.CompletionText } else { $m.CompletionText } } } }"
            Dim results As Collection(Of PSObject) = PSPlusHost.Invoke(exec, script, PSPlusExec.ExecutionOptions.None, Nothing)
            ' No results, or none returned by Invoke, gives Nothing, which GetMatches treats as no
            ' matches.
            If results Is Nothing OrElse results.Count = 0 Then Return Nothing
            Dim list As New List(Of String)
            For Each o As PSObject In results
                If o IsNot Nothing Then list.Add(o.BaseObject.ToString)
            Next
            Return list.ToArray
        End Function

        Private Shared Function Quote(ByVal s As String) As String
            ' Single quotes are doubled for a PowerShell single-quoted literal: O'Neil becomes
            ' 'O''Neil', so the line cannot end the literal early.
            Return "'" & s.Replace("'", "''") & "'"
        End Function

        Shared Function GenerateMatchSet(ByVal sentence As String, ByVal lastWord As String, ByVal exec As PSPlusExec, ByVal ci As CultureInfo, ByVal completingAtStartOfLine As Boolean, ByRef addQuotes As Boolean) As String()
            addQuotes = False
            Return Complete(exec, sentence, lastWord)
        End Function

        ''' <summary>
        ''' No remote runspace is pushed on this host, so the local session answers.
        ''' </summary>
        Shared Function GenerateMatchSetRemote(ByVal sentence As String, ByVal lastWord As String, ByVal exec As PSPlusExec, ByVal ci As CultureInfo, ByVal completingAtStartOfLine As Boolean, ByRef addQuotes As Boolean) As String()
            Return GenerateMatchSet(sentence, lastWord, exec, ci, completingAtStartOfLine, addQuotes)
        End Function

        ''' <summary>
        ''' Parameters, members and arguments of the command in line.
        ''' </summary>
        Shared Function GenerateMatchSetFromCmdlet(ByVal line As String, ByVal lastWord As String, ByVal exec As PSPlusExec) As String()
            Return Complete(exec, line, lastWord)
        End Function

        Shared Function GenerateMatchSetFromCmdletRemote(ByVal line As String, ByVal lastWord As String, ByVal exec As PSPlusExec) As String()
            Return GenerateMatchSetFromCmdlet(line, lastWord, exec)
        End Function

        ''' <summary>
        ''' Command names that start with lastWord.
        ''' </summary>
        Shared Function GenerateMatchSetOfCmdlets(ByVal lastWord As String, ByVal isPSSnapInSpecified As Boolean, ByVal exec As PSPlusExec, ByVal ci As CultureInfo) As String()
            ' The word alone is the line, so it stands in command position, and only Command
            ' results are kept.
            Return Complete(exec, lastWord, lastWord, "Command")
        End Function

        ''' <summary>
        ''' Files and folders that start with lastWord.
        ''' </summary>
        Shared Function GenerateMatchSetOfFiles(ByVal lastWord As String, ByVal exec As PSPlusExec, ByVal ci As CultureInfo, ByVal completingAtStartOfLine As Boolean) As String()
            ' Away from the line start "Get-ChildItem " is prefixed so the word is read as a path
            ' argument; $s still counts from the end, so the prefix never reaches the results.
            Return Complete(exec, If(completingAtStartOfLine, "", "Get-ChildItem ") & lastWord, lastWord, "ProviderItem", "ProviderContainer")
        End Function

        ''' <summary>
        ''' True when word looks like a command name (Verb-Noun, optionally Snapin\Verb-Noun).
        ''' </summary>
        Shared Function IsCommandLikeCmdlet(ByVal word As String, ByRef isPSSnapInSpecified As Boolean) As Boolean
            ' Set from the backslash alone, even when the pattern below does not match.
            isPSSnapInSpecified = word.Contains("\")
            ' "Get-" matches because the noun may be empty, and "Module\Get-Item" matches with its
            ' prefix; "Get" without a hyphen does not.
            Return System.Text.RegularExpressions.Regex.IsMatch(word, "^([\w.]+\\)?\w+-\w*$")
        End Function

#End Region

    End Class
End Namespace
