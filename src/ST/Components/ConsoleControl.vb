Imports System.ComponentModel
Imports System.Threading
Imports System.Management.Automation
Imports Microsoft.Win32.SafeHandles
Imports PSP.NativeAPI

Namespace ST.Components
    ''' <summary>
    ''' The console: a screen buffer of coloured character cells with a cursor, shown on p1, and a
    ''' queue of keys the user typed (or that were sent through Native) for the host to read.
    ''' Buffer and queue may be used from the host thread; painting happens on the UI thread.
    ''' </summary>
    <Designer(GetType(MyControlDesigner))> _
    Friend Class ConsoleControl
        Inherits UserControl

        ''' <summary>
        ''' Values passed to onMenuRequest. The Get ones expect the handler to fill data; the Set
        ''' and action ones carry their value in data.
        ''' </summary>
        Public Enum Request
            ExitMiniMode = 1
            GetAlwaysOnTop = 2
            GetHwnd = 3
            GetOpacity = 4
            GetVariableState = 5
            ResetVariableToolWindows = 6
            SetAlywaysOnTop = 7
            SetOpacity = 8
        End Enum

        Public Event onALTENTER()
        ''' <summary>
        ''' cancel is ByRef: a handler that sets it keeps the key out of the input queue.
        ''' </summary>
        Public Event onCursorKey(ByVal keycode As Keys, ByRef cancel As Boolean)
        Public Event onDoubleClick()
        Public Event onEnter()
        Public Event onExit()
        Public Event onFunctionKey(ByVal keycode As Keys, ByRef cancel As Boolean)
        ''' <summary>
        ''' data is ByRef, so a Get request reads its answer back from the handler.
        ''' </summary>
        Public Event onMenuRequest(ByVal request As Request, ByRef data As Integer)
        ''' <summary>
        ''' Raised in place of queuing a key when ListenTrigger is on and the key was added by
        ''' AddTrigger.
        ''' </summary>
        Public Event onTrigger(ByVal key As String, ByRef cancel As Boolean)
        Public Event QuickEditModeChanged(ByVal active As Boolean)
        Public Event onOneQuickEditDone()
        Public Event onTitleChange(ByVal text As String)
        Public Event onClipCopy()
        Public Event onESC()
        Public Event onKeepFocus(ByVal mode As Boolean)
        Public Event onPrintScreen()
        ''' <summary>
        ''' A handler that sets cancel turns Ctrl+C into onClipCopy instead of a break.
        ''' </summary>
        Public Event onCtrlC(ByRef cancel As Boolean)
        Public Event onPropertyPageExit()
        ''' <summary>
        ''' Setting cancel keeps the font dialog from opening.
        ''' </summary>
        Public Event onPropertyPageShow(ByRef cancel As Boolean)
        ''' <summary>
        ''' Ctrl+C as a break; the host's break handler listens.
        ''' </summary>
        Friend Event BreakPressed()

        ''' <summary>
        ''' The console of this process: the last one created, or the one AllocConsole made.
        ''' </summary>
        Friend Shared Current As ConsoleControl

        ''' <summary>
        ''' p1 draws the cells and takes the keys. p6 behind it shows the background around the
        ''' whole cells and holds the restore button.
        ''' </summary>
        Friend WithEvents p1 As ConsolePanel
        Friend p6 As Panel
        Friend WithEvents ButtonRestore As Button
        Friend ImageList1 As ImageList
        ''' <summary>
        ''' Writers only mark the buffer dirty; this timer does the repaint on the UI thread.
        ''' </summary>
        Friend WithEvents Timer1 As System.Windows.Forms.Timer
        Private WithEvents _menu As ContextMenuStrip

        Public Sub New()
            ' Order matters here. The panels must exist before SetConsoleFont and ResizeBuffer run
            ' and before UpdateColorTable colours them. ResizeBuffer starts from an empty _buf, so
            ' every cell begins blank.
            p6 = New Panel With {.Dock = DockStyle.Fill}
            p1 = New ConsolePanel With {.Dock = DockStyle.Fill}
            ButtonRestore = New Button With {.Size = New Size(20, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Visible = False, .FlatStyle = FlatStyle.Flat}
            ImageList1 = New ImageList
            Timer1 = New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
            _menu = New ContextMenuStrip
            p6.Controls.Add(ButtonRestore)
            p6.Controls.Add(p1)
            Controls.Add(p6)
            Size = New Size(640, 400)
            ' The button sits 24 pixels from p6's right edge, and its Right anchor keeps it there
            ' when the control is resized.
            ButtonRestore.Location = New Point(p6.Width - 24, 2)
            SetConsoleFont(New Font(FontFamily.GenericMonospace, 10))
            ' 120 x 3000 is wider and much taller than the window, so past output can be scrolled
            ' back.
            ResizeBuffer(New Size(120, 3000))
            UpdateColorTable()
            ' Each new console replaces the shared Current.
            Current = Me
        End Sub

        ''' <summary>
        ''' The text surface: takes every key and character, so Tab, the arrows and letters that
        ''' are some button's mnemonic reach the console.
        ''' </summary>
        Friend Class ConsolePanel
            Inherits Panel
            Public Sub New()
                DoubleBuffered = True
                ' UserPaint with AllPaintingInWmPaint lets p1_Paint draw everything without a
                ' separate background erase. Together with DoubleBuffered this avoids flicker on
                ' each repaint.
                SetStyle(ControlStyles.Selectable Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
                TabStop = True
            End Sub
            Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
                ' Every key counts as input, so while p1 has focus the form does not use Tab, the
                ' arrows or Enter for navigation or default buttons.
                Return True
            End Function
            Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
                Return True
            End Function
            Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
                ' A click gives p1 the keyboard focus, which key handling and the cursor bar
                ' depend on.
                Focus()
                MyBase.OnMouseDown(e)
            End Sub
        End Class

#Region "Screen buffer"

        ''' <summary>
        ''' _lock guards the cell arrays, _buf, the cursor and _winTop, so the host thread cannot
        ''' write while the UI thread paints.
        ''' </summary>
        Private ReadOnly _lock As New Object
        ''' <summary>
        ''' Cells are indexed (row, column). Colours are ConsoleColor values stored as bytes.
        ''' </summary>
        Private _ch(,) As Char
        Private _fg(,) As Byte
        Private _bg(,) As Byte
        Private _buf As Size
        Private _cx, _cy, _winTop As Integer
        ''' <summary>
        ''' Set by every change and cleared by Timer1 when it repaints.
        ''' </summary>
        Private _dirty As Boolean
        ' A new console window is titled with the program that started it.
        Private _title As String = Application.ExecutablePath
        ''' <summary>
        ''' Default colours for the blank cells made by resizing, LineFeed and reads outside the
        ''' buffer.
        ''' </summary>
        Friend Foreground As ConsoleColor = ConsoleColor.DarkYellow
        Friend Background As ConsoleColor = ConsoleColor.DarkMagenta
        Private _colors(15) As Color

        ''' <summary>
        ''' Builds new arrays and copies the overlap; cells outside the old buffer become blanks in
        ''' the default colours. Growing from 80 x 25 to 120 x 3000 keeps the old block in the
        ''' top-left corner. On the first call _buf is 0 x 0, so every cell is blank.
        ''' </summary>
        Private Sub ResizeBuffer(ByVal s As Size)
            SyncLock _lock
                Dim ch(s.Height - 1, s.Width - 1) As Char, fg(s.Height - 1, s.Width - 1) As Byte, bg(s.Height - 1, s.Width - 1) As Byte
                For y As Integer = 0 To s.Height - 1
                    For x As Integer = 0 To s.Width - 1
                        If y < _buf.Height AndAlso x < _buf.Width Then
                            ch(y, x) = _ch(y, x) : fg(y, x) = _fg(y, x) : bg(y, x) = _bg(y, x)
                        Else
                            ch(y, x) = " "c : fg(y, x) = CByte(Foreground) : bg(y, x) = CByte(Background)
                        End If
                    Next
                Next
                _ch = ch : _fg = fg : _bg = bg : _buf = s
                ' The cursor is pulled inside the new bounds; _winTop is not changed here.
                _cx = Math.Min(_cx, s.Width - 1) : _cy = Math.Min(_cy, s.Height - 1)
            End SyncLock
            ' Changed is called after the lock is released; it only sets a flag.
            Changed()
        End Sub

        Private Sub Changed()
            ' Only a flag is set, so writers on any thread never touch the control; Timer1_Tick
            ' repaints.
            _dirty = True
        End Sub

        ''' <summary>
        ''' Writes text at the cursor in the given colours. Cr goes to the row start, Lf to the
        ''' next row's start, Back one cell left, Tab to the next multiple of 8; the text wraps at
        ''' the buffer edge and the buffer scrolls up at its bottom.
        ''' </summary>
        Friend Sub Write(ByVal text As String, ByVal fg As ConsoleColor, ByVal bg As ConsoleColor)
            SyncLock _lock
                For Each c As Char In text
                    Select Case c
                        ' Cr only returns to column 0, so text after it overwrites the row. Lf
                        ' both returns and advances a row.
                        Case ControlChars.Cr : _cx = 0
                        Case ControlChars.Lf : _cx = 0 : LineFeed()
                        Case ControlChars.Back : If _cx > 0 Then _cx -= 1
                        ' The recursive Write re-enters _lock, which Monitor allows on the same
                        ' thread. At column 5 it writes 3 blanks to reach column 8; at column 8 it
                        ' writes a full 8.
                        Case ControlChars.Tab : Write(New String(" "c, 8 - (_cx Mod 8)), fg, bg)
                        Case Else
                            _ch(_cy, _cx) = c : _fg(_cy, _cx) = CByte(fg) : _bg(_cy, _cx) = CByte(bg)
                            _cx += 1
                            ' Filling the last column wraps at once, so _cx stays below the buffer
                            ' width.
                            If _cx >= _buf.Width Then _cx = 0 : LineFeed()
                    End Select
                Next
                ' The window follows the cursor after each write, so new output stays visible.
                FollowCursor()
            End SyncLock
            Changed()
        End Sub

        ''' <summary>
        ''' Called with _lock held. At the bottom row every array shifts up one row. Array.Copy
        ''' treats a 2-D array in row order, so copying from offset Width to 0 moves rows 1 to
        ''' Height-1 onto rows 0 to Height-2. At 120 x 3000 that is 359880 cells per array, and the
        ''' freed bottom row is blanked in the default colours.
        ''' </summary>
        Private Sub LineFeed()
            _cy += 1
            If _cy >= _buf.Height Then
                Dim n As Integer = (_buf.Height - 1) * _buf.Width
                Array.Copy(_ch, _buf.Width, _ch, 0, n)
                Array.Copy(_fg, _buf.Width, _fg, 0, n)
                Array.Copy(_bg, _buf.Width, _bg, 0, n)
                _cy = _buf.Height - 1
                For x As Integer = 0 To _buf.Width - 1
                    SetCell(x, _cy, " "c, Foreground, Background)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Scrolls only as far as needed to show the cursor row. With 25 rows, _winTop 10 and the
        ''' cursor on row 50, _winTop becomes 26, so row 50 is the last row shown. A cursor above
        ''' the window puts its row at the top.
        ''' </summary>
        Private Sub FollowCursor()
            Dim rows As Integer = WindowSize.Height
            If _cy >= _winTop + rows Then _winTop = _cy - rows + 1
            If _cy < _winTop Then _winTop = _cy
        End Sub

        Friend Property CursorPosition() As Point
            Get
                Return New Point(_cx, _cy)
            End Get
            Set(ByVal value As Point)
                SyncLock _lock
                    ' Out-of-range positions are clamped, not rejected: (-3, 5000) on a 120 x 3000
                    ' buffer becomes (0, 2999).
                    _cx = Math.Max(0, Math.Min(value.X, _buf.Width - 1))
                    _cy = Math.Max(0, Math.Min(value.Y, _buf.Height - 1))
                    FollowCursor()
                End SyncLock
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Row of the buffer shown at the top of the window.
        ''' </summary>
        Friend Property WindowTop() As Integer
            Get
                Return _winTop
            End Get
            Set(ByVal value As Integer)
                ' Clamped to a buffer row, so the mouse wheel and PageUp/PageDown stop at the
                ' buffer ends.
                _winTop = Math.Max(0, Math.Min(value, _buf.Height - 1))
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' The cells of rect, as (character, foreground, background) per row and column.
        ''' </summary>
        Friend Function GetCells(ByVal rect As Rectangle) As Host.BufferCell(,)
            ' Cells outside the buffer come back as blanks in the default colours, so any rect
            ' yields a full array of its size. A zero-size rect yields an empty array.
            Dim r(rect.Height - 1, rect.Width - 1) As Host.BufferCell
            SyncLock _lock
                For y As Integer = 0 To rect.Height - 1
                    For x As Integer = 0 To rect.Width - 1
                        Dim by As Integer = rect.Y + y, bx As Integer = rect.X + x
                        If by >= 0 AndAlso by < _buf.Height AndAlso bx >= 0 AndAlso bx < _buf.Width Then
                            r(y, x) = New Host.BufferCell(_ch(by, bx), CType(_fg(by, bx), ConsoleColor), CType(_bg(by, bx), ConsoleColor), Host.BufferCellType.Complete)
                        Else
                            r(y, x) = New Host.BufferCell(" "c, Foreground, Background, Host.BufferCellType.Complete)
                        End If
                    Next
                Next
            End SyncLock
            Return r
        End Function

        ''' <summary>
        ''' SetCell drops cells that land outside the buffer, so origin may be negative or partly
        ''' off the buffer.
        ''' </summary>
        Friend Sub SetCells(ByVal origin As Point, ByVal cells As Host.BufferCell(,))
            SyncLock _lock
                For y As Integer = 0 To cells.GetLength(0) - 1
                    For x As Integer = 0 To cells.GetLength(1) - 1
                        SetCell(origin.X + x, origin.Y + y, cells(y, x).Character, cells(y, x).ForegroundColor, cells(y, x).BackgroundColor)
                    Next
                Next
            End SyncLock
            Changed()
        End Sub

        ''' <summary>
        ''' Fills rect with one cell; a rect with Left -1 means the whole buffer.
        ''' </summary>
        Friend Sub Fill(ByVal rect As Rectangle, ByVal c As Char, ByVal fg As ConsoleColor, ByVal bg As ConsoleColor)
            ' Left -1 replaces the rect with the whole buffer.
            If rect.X = -1 Then rect = New Rectangle(Point.Empty, _buf)
            SyncLock _lock
                For y As Integer = rect.Top To rect.Bottom - 1
                    For x As Integer = rect.Left To rect.Right - 1
                        SetCell(x, y, c, fg, bg)
                    Next
                Next
            End SyncLock
            Changed()
        End Sub

        ''' <summary>
        ''' Moves the cells of source to destination; uncovered source cells get the fill cell.
        ''' </summary>
        Friend Sub Scroll(ByVal source As Rectangle, ByVal destination As Point, ByVal c As Char, ByVal fg As ConsoleColor, ByVal bg As ConsoleColor)
            SyncLock _lock
                ' The source is copied before it is blanked, so overlapping source and destination
                ' still move the original cells. GetCells and SetCells take _lock again, which is
                ' allowed on the same thread.
                Dim cells As Host.BufferCell(,) = GetCells(source)
                For y As Integer = source.Top To source.Bottom - 1
                    For x As Integer = source.Left To source.Right - 1
                        SetCell(x, y, c, fg, bg)
                    Next
                Next
                SetCells(destination, cells)
            End SyncLock
            Changed()
        End Sub

        Private Sub SetCell(ByVal x As Integer, ByVal y As Integer, ByVal c As Char, ByVal fg As ConsoleColor, ByVal bg As ConsoleColor)
            ' This bounds check is what lets Fill, SetCells and Scroll accept rectangles that
            ' stick out of the buffer.
            If y < 0 OrElse y >= _buf.Height OrElse x < 0 OrElse x >= _buf.Width Then Return
            _ch(y, x) = c : _fg(y, x) = CByte(fg) : _bg(y, x) = CByte(bg)
        End Sub

        ''' <summary>
        ''' The buffer's rows as text with trailing blanks removed, up to the last row written.
        ''' </summary>
        Friend Function GetText() As String
            Dim sb As New System.Text.StringBuilder
            SyncLock _lock
                ' Rows below LastUsedRow are left out. Every row ends with CrLf, the last one
                ' included.
                For y As Integer = 0 To LastUsedRow()
                    Dim chars(_buf.Width - 1) As Char
                    For x As Integer = 0 To _buf.Width - 1
                        chars(x) = _ch(y, x)
                    Next
                    sb.Append(New String(chars).TrimEnd()).Append(vbCrLf)
                Next
            End SyncLock
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Scans up from the bottom for a non-blank cell below the cursor; if there is none, the
        ''' cursor row counts as the last. A character placed far below the cursor by SetCells still
        ''' counts.
        ''' </summary>
        Private Function LastUsedRow() As Integer
            For y As Integer = _buf.Height - 1 To _cy + 1 Step -1
                For x As Integer = 0 To _buf.Width - 1
                    If _ch(y, x) <> " "c Then Return y
                Next
            Next
            Return _cy
        End Function

        Friend Function GetScreenBufferInfo() As Native.CONSOLE_SCREEN_BUFFER_INFO
            Dim info As New Native.CONSOLE_SCREEN_BUFFER_INFO
            Dim w As Size = WindowSize
            ' CShort throws OverflowException above 32767, so buffer and window sizes must stay
            ' within that range here.
            info.BufferSize.X = CShort(_buf.Width) : info.BufferSize.Y = CShort(_buf.Height)
            info.CursorPosition.X = CShort(_cx) : info.CursorPosition.Y = CShort(_cy)
            ' The window starts at column 0. Right and Bottom are inclusive, hence the -1.
            info.WindowRect.Left = 0 : info.WindowRect.Top = CShort(_winTop)
            info.WindowRect.Right = CShort(w.Width - 1) : info.WindowRect.Bottom = CShort(_winTop + w.Height - 1)
            Return info
        End Function

        Friend Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
                ' Every assignment raises onTitleChange, even when the title is unchanged.
                RaiseEvent onTitleChange(value)
            End Set
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property BufferSize() As Size
            Get
                Return _buf
            End Get
            Set(ByVal value As Size)
                ' An equal size, or a zero or negative dimension, is ignored, so ResizeBuffer
                ' never builds an empty array.
                If value <> _buf AndAlso value.Width > 0 AndAlso value.Height > 0 Then ResizeBuffer(value)
            End Set
        End Property

        ''' <summary>
        ''' Whole character cells that fit on the surface, at least 1 x 1 and at most the buffer.
        ''' </summary>
        Public ReadOnly Property WindowSize() As Size
            Get
                ' Width uses the fractional cell width, height the whole pixel height. 645 x 400
                ' pixels with 8.0 x 16 cells gives 80 x 25.
                Dim cols As Integer = CInt(Math.Floor(p1.ClientSize.Width / _cellW))
                Dim rows As Integer = p1.ClientSize.Height \ _cellH
                Return New Size(Math.Max(1, Math.Min(cols, _buf.Width)), Math.Max(1, Math.Min(rows, _buf.Height)))
            End Get
        End Property

        ''' <summary>
        ''' Screen colour of a console colour (0-15).
        ''' </summary>
        Friend Function ColorOf(ByVal index As Integer) As Color
            ' And 15 keeps any index inside the table: 17 gives colour 1.
            Return _colors(index And 15)
        End Function

        ''' <summary>
        ''' Background colour index of the console.
        ''' </summary>
        Public Function GetBackColor() As Integer
            Return CInt(Background)
        End Function

        ''' <summary>
        ''' Reloads the 16 console colours; DarkMagenta and DarkYellow carry the PowerShell blue and
        ''' white, as the PowerShell console uses them for its default background and text.
        ''' </summary>
        Public Sub UpdateColorTable()
            Dim t As Integer() = {&H0, &H80, &H8000, &H8080, &H800000, &H12456, &HEEEDF0, &HC0C0C0, &H808080, &HFF, &HFF00, &HFFFF, &HFF0000, &HFF00FF, &HFFFF00, &HFFFFFF}
            For i As Integer = 0 To 15
                ' Each entry holds red in bits 16 to 23, green in 8 to 15 and blue in 0 to 7.
                _colors(i) = Color.FromArgb(t(i) >> 16, (t(i) >> 8) And 255, t(i) And 255)
            Next
            ' The panels are recoloured too, since their BackColor is what shows outside the
            ' painted cells.
            AdjustColorPanel()
            Changed()
        End Sub

        Public Sub AdjustColorPanel()
            p6.BackColor = ColorOf(Background)
            p1.BackColor = p6.BackColor
        End Sub

#End Region

#Region "Input queue"

        ''' <summary>
        ''' The queue is its own lock object: EnqueueKey pulses it and ReadKey waits on it.
        ''' </summary>
        Private ReadOnly _keys As New Queue(Of Host.KeyInfo)

        Friend Sub EnqueueKey(ByVal virtualKey As Integer, ByVal c As Char, Optional ByVal state As Integer = 0)
            SyncLock _keys
                _keys.Enqueue(New Host.KeyInfo(virtualKey, c, CType(state, Host.ControlKeyStates), True))
                ' PulseAll wakes every waiting reader; each one rechecks the count, so only one
                ' takes the key.
                Monitor.PulseAll(_keys)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Waits for the next key.
        ''' </summary>
        Friend Function ReadKey() As Host.KeyInfo
            SyncLock _keys
                ' Monitor.Wait releases the lock while blocked, so EnqueueKey can get in. The
                ' While loop retests after each wake because another reader may have taken the key
                ' first. There is no timeout, so with no key the caller blocks.
                While _keys.Count = 0
                    Monitor.Wait(_keys)
                End While
                Return _keys.Dequeue()
            End SyncLock
        End Function

        Friend ReadOnly Property KeyAvailable() As Boolean
            Get
                SyncLock _keys
                    Return _keys.Count > 0
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' True when an Enter waits in the queue.
        ''' </summary>
        Friend Function EnterPending() As Boolean
            SyncLock _keys
                For Each k As Host.KeyInfo In _keys
                    ' Only the virtual key code is compared, so an Enter typed on the keyboard and
                    ' one queued by TypeText both count.
                    If k.VirtualKeyCode = Keys.Enter Then Return True
                Next
            End SyncLock
            Return False
        End Function

        Friend Sub FlushInput()
            SyncLock _keys
                _keys.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Types text into the queue: Cr, Lf or CrLf is one Enter, Back Backspace, Tab Tab, Chr(27) Escape.
        ''' </summary>
        Friend Sub TypeText(ByVal text As String)
            For i As Integer = 0 To text.Length - 1
                Dim ch As Char = text(i)
                Select Case ch
                    ' An Lf right after a Cr is skipped, so CrLf types a single Enter: a, CrLf, b
                    ' gives a, Enter, b. A lone Lf still gives Enter.
                    Case ControlChars.Lf : If i = 0 OrElse text(i - 1) <> ControlChars.Cr Then EnqueueKey(Keys.Enter, ControlChars.Cr)
                    Case ControlChars.Cr : EnqueueKey(Keys.Enter, ControlChars.Cr)
                    Case ControlChars.Back : EnqueueKey(Keys.Back, ControlChars.Back)
                    Case ControlChars.Tab : EnqueueKey(Keys.Tab, ControlChars.Tab)
                    Case ChrW(27) : EnqueueKey(Keys.Escape, ChrW(27))
                    ' Other characters go in with virtual key 0, as p1_KeyPress queues typed
                    ' letters.
                    Case Else : EnqueueKey(0, ch)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Ctrl+C: the break goes to the host's break handler.
        ''' </summary>
        Friend Sub SendBreak()
            RaiseEvent BreakPressed()
        End Sub

        ''' <summary>
        ''' Types text into the console; execute presses Enter after it.
        ''' </summary>
        Public Sub SendTextToConsole(ByVal text As String, ByVal execute As Boolean)
            TypeText(text)
            ' The Enter follows the whole text, so the host reads the complete line before it.
            If execute Then EnqueueKey(Keys.Enter, ControlChars.Cr)
        End Sub

        Public Sub SendEsc()
            EnqueueKey(Keys.Escape, ChrW(27))
        End Sub

        ''' <summary>
        ''' Typed characters the host has not read yet; setting it replaces them.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property CurrentInput() As String
            Get
                Dim sb As New System.Text.StringBuilder
                SyncLock _keys
                    For Each k As Host.KeyInfo In _keys
                        ' Enter, Tab, Backspace, Escape and keys queued with character 0 are below
                        ' space and are left out, so the string holds only printable text.
                        If k.Character >= " "c Then sb.Append(k.Character)
                    Next
                End SyncLock
                Return sb.ToString
            End Get
            Set(ByVal value As String)
                ' Flushing drops every queued key, not only characters, before the new text is
                ' typed.
                FlushInput()
                TypeText(value)
            End Set
        End Property

        Public Sub InsertClipboard()
            ' Mono's Clipboard.GetText asks the owner for every format it knows and deserializes
            ' what comes under a name the program itself once put serializable data under (any
            ' Clipboard.SetText does); an owner that answers every name (xclip) makes it throw.
            ' The console asks Mono's clipboard for the text format alone.
            Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
            ' ClipboardOpen with False and ClipboardRetrieve with the UnicodeText format id are
            ' invoked through reflection. A result that is not a String becomes Nothing, and
            ' nothing is typed.
            Dim clip As Object = xplat.GetMethod("ClipboardOpen", flags).Invoke(Nothing, {False})
            Dim text = TryCast(xplat.GetMethod("ClipboardRetrieve", flags).Invoke(Nothing, {clip, DataFormats.GetFormat(DataFormats.UnicodeText).Id, Nothing}), String)
            ' CrLf becomes Cr, so each pasted line break types one Enter.
            If text IsNot Nothing Then TypeText(text.Replace(vbCrLf, vbCr))
        End Sub

        Shared Function GetInputHandle() As SafeFileHandle
            ' False means the SafeFileHandle does not own the standard input handle, so disposing
            ' it leaves that handle open.
            Return New SafeFileHandle(Native.GetStdHandle(Native.StdHandle.InputHandle), False)
        End Function

        Shared Function FlushConsoleInputBuffer(ByVal handle As SafeFileHandle) As Boolean
            Return Native.FlushConsoleInputBuffer(handle.DangerousGetHandle)
        End Function

#End Region

#Region "Settings used by the main window"

        ''' <summary>
        ''' Each key is held once; AddTrigger skips duplicates.
        ''' </summary>
        Private _triggers As New List(Of String)
        Private _quickEdit, _oneQuickEdit, _cursorVisible As Boolean
        Private _moveForm As Form
        Private _frozen As Boolean

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property ListenTrigger As Boolean
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property canAutoAdjust As Boolean
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property isNativeApp As Boolean
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property isEmbedConsole As Boolean
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property PGUPDOWNScrollsConsole As Boolean = True

        ''' <summary>
        ''' Keys that raise onTrigger instead of being typed while ListenTrigger is on.
        ''' </summary>
        Public Sub AddTrigger(ByVal key As String)
            If Not _triggers.Contains(key) Then _triggers.Add(key)
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property QuickEditMode() As Boolean
            Get
                Return _quickEdit
            End Get
            Set(ByVal value As Boolean)
                ' Only a real change raises QuickEditModeChanged.
                If value = _quickEdit Then Return
                _quickEdit = value
                RaiseEvent QuickEditModeChanged(value)
            End Set
        End Property

        ''' <summary>
        ''' Allows one mouse selection; onOneQuickEditDone follows when it is taken.
        ''' </summary>
        Public Sub OneQuickEdit()
            ' The flag lets one left drag select even with QuickEditMode off; CheckForSelection
            ' clears it.
            _oneQuickEdit = True
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property CloseButtonVisible() As Boolean
            Get
                Return ButtonRestore.Visible
            End Get
            Set(ByVal value As Boolean)
                ButtonRestore.Visible = value
                ' BringToFront keeps the button above p1, which fills p6 and would otherwise cover
                ' it.
                ButtonRestore.BringToFront()
            End Set
        End Property

        Private Sub ButtonRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRestore.Click
            RaiseEvent onExit()
        End Sub

        Public Sub HideCursor()
            _cursorVisible = False
            Changed()
        End Sub

        Public Sub ShowCursor()
            _cursorVisible = True
            Changed()
        End Sub

        Public ReadOnly Property hasFocus() As Boolean
            Get
                Return p1.Focused
            End Get
        End Property

        Public Sub SetFocus(ByVal hwnd As IntPtr)
            p1.Focus()
        End Sub

        Public Sub KillFocus()
            ' Losing focus ends any selection without copying it. Clearing ActiveControl then
            ' takes focus off the console.
            CheckForSelection(False)
            If ContainsFocus AndAlso ParentForm IsNot Nothing Then ParentForm.ActiveControl = Nothing
        End Sub

        ''' <summary>
        ''' Closes the console menu if it is open.
        ''' </summary>
        Public Sub CancelContext()
            ' Closing a menu that is not open does nothing.
            _menu.Close()
        End Sub

        ''' <summary>
        ''' Keys reach the console through its own key events, so there is no keyboard hook; this
        ''' stops the repaint timer when the program closes.
        ''' </summary>
        Public Sub EndHook()
            Timer1.Enabled = False
        End Sub

        ''' <summary>
        ''' While a drag or a cover is on, the console is not repainted.
        ''' </summary>
        Public Sub StartDrag()
            ' Only Timer1's repaint is blocked. The buffer keeps changing and _dirty stays set, so
            ' the first tick after EndDrag repaints.
            _frozen = True
        End Sub

        Public Sub EndDrag()
            _frozen = False
            Changed()
        End Sub

        Public Sub CoverShow()
            ' With p1 hidden, p6's background shows. CoverHide's Changed asks for a repaint when
            ' p1 returns.
            p1.Visible = False
        End Sub

        Public Sub CoverHide()
            p1.Visible = True
            Changed()
        End Sub

        ''' <summary>
        ''' Dragging the console with the mouse moves the form (mini mode).
        ''' </summary>
        Public Sub EnableFormMove(ByVal hwnd As IntPtr)
            ' FromHandle finds the control for a handle in this process. A handle that is not a
            ' Form gives Nothing, and dragging stays off.
            _moveForm = TryCast(Control.FromHandle(hwnd), Form)
        End Sub

        Public Sub DisableFormMove()
            _moveForm = Nothing
        End Sub

        Public Sub SwitchTopmost(ByVal topmost As Boolean)
            ' The handler receives 1 for on and 0 for off; any reply in data is not read.
            Dim data As Integer = If(topmost, 1, 0)
            RaiseEvent onMenuRequest(Request.SetAlywaysOnTop, data)
        End Sub

        ''' <summary>
        ''' Compact mode shows the restore button on the console; ShowNormal hides it again.
        ''' </summary>
        Public Sub ShowSmall()
            CloseButtonVisible = True
        End Sub

        Public Sub ShowNormal()
            CloseButtonVisible = False
        End Sub

        ''' <summary>
        ''' The form may size freely; the console shows the whole cells that fit.
        ''' </summary>
        Public Function ProcessSizeMsg(ByVal m As Message) As Message
            Return m
        End Function

#End Region

#Region "Font and size"

        Private _font As Font
        Private _cellW As Single = 8
        Private _cellH As Integer = 16

        Private Sub SetConsoleFont(ByVal f As Font)
            _font = f
            ' Ten Ws measured together give one cell's width with its fraction: 81 pixels for ten
            ' gives 8.1. A rounded width would let columns drift across 120 cells.
            _cellW = TextRenderer.MeasureText("WWWWWWWWWW", f, Size.Empty, TextFormatFlags.NoPadding).Width / 10.0F
            ' Font.Height is the line spacing in pixels and serves as the row height.
            _cellH = f.Height
            Changed()
        End Sub

        Public Function GetFontFamily() As String
            Return _font.FontFamily.Name
        End Function

        Public Function GetFontSize() As Integer
            Return CInt(_font.Size)
        End Function

        Public Sub SetFontFamily(ByVal name As String)
            ' Changing the family keeps the current size; SetFontSize keeps the family.
            SetConsoleFont(New Font(name, _font.Size))
        End Sub

        Public Sub SetFontSize(ByVal size As Integer)
            SetConsoleFont(New Font(_font.FontFamily, size))
        End Sub

        Public Sub UpdateFontSize(ByVal redraw As Boolean)
            ' Re-measures the current font, then fits the buffer and window to the new cell size.
            SetConsoleFont(_font)
            UpdateSize(redraw)
        End Sub

        ''' <summary>
        ''' Size of one character cell in pixels.
        ''' </summary>
        Friend ReadOnly Property CellSize() As Size
            Get
                ' Rounded up, so a cell of 8.1 pixels counts as 9 and covers its text.
                Return New Size(CInt(Math.Ceiling(_cellW)), _cellH)
            End Get
        End Property

        ''' <summary>
        ''' Fits the console to the surface; with canAutoAdjust the buffer width follows the window.
        ''' Returns the window size in cells.
        ''' </summary>
        Public Function UpdateSize(ByVal redraw As Boolean) As Size
            If canAutoAdjust Then
                Dim cols As Integer = CInt(Math.Floor(p1.ClientSize.Width / _cellW))
                ' Only the width follows. ResizeBuffer keeps the height and the cells that fit the
                ' new width.
                If cols > 0 AndAlso cols <> _buf.Width Then BufferSize = New Size(cols, _buf.Height)
            End If
            SyncLock _lock
                ' The window may now hold a different number of rows, so the cursor row is brought
                ' back into view.
                FollowCursor()
            End SyncLock
            Changed()
            Return WindowSize
        End Function

        ''' <summary>
        ''' The buffer width is set to the window width once.
        ''' </summary>
        Public Sub SetFixedSize()
            ' The buffer takes the number of columns visible now and keeps it while canAutoAdjust
            ' is off.
            BufferSize = New Size(WindowSize.Width, _buf.Height)
        End Sub

        ''' <summary>
        ''' Pixels of the surface not covered by whole cells.
        ''' </summary>
        Public Function GetExcessSpace() As Size
            Dim w As Size = WindowSize
            ' With 645 x 400 pixels and 8.0 x 16 cells the window is 80 x 25 cells and the excess
            ' is 5 x 0.
            Return New Size(Math.Max(0, p1.ClientSize.Width - CInt(w.Width * _cellW)), Math.Max(0, p1.ClientSize.Height - w.Height * _cellH))
        End Function

        ''' <summary>
        ''' The strip around the whole cells takes the console background.
        ''' </summary>
        Public Sub AdjustBlank()
            AdjustColorPanel()
            Changed()
        End Sub

        Public Sub ShowProperties()
            Dim cancel As Boolean = False
            RaiseEvent onPropertyPageShow(cancel)
            If cancel Then Return
            ' onKeepFocus(True) before and onKeepFocus(False) after bracket the modal dialog.
            RaiseEvent onKeepFocus(True)
            ' Only fixed-pitch fonts are offered, since the cell grid gives every character the
            ' same width.
            Using d As New FontDialog With {.FixedPitchOnly = True, .Font = _font, .ShowEffects = False}
                If d.ShowDialog(Me) = DialogResult.OK Then
                    SetConsoleFont(d.Font)
                    UpdateSize(False)
                End If
            End Using
            RaiseEvent onKeepFocus(False)
            RaiseEvent onPropertyPageExit()
        End Sub

#End Region

#Region "Hardcopy"

        ''' <summary>
        ''' The buffer as HTML with its colours; text receives it as plain text.
        ''' </summary>
        Public Function GetHardcopy(ByRef text As String) As String
            text = GetText()
            Dim html As New System.Text.StringBuilder
            ' The pre carries the console font, its point size and the console background.
            html.AppendFormat("<pre style=""font-family:'{0}';font-size:{1}pt;background-color:{2}"">", _font.FontFamily.Name, _font.Size, ColorTranslator.ToHtml(ColorOf(Background)))
            SyncLock _lock
                ' Rows up to LastUsedRow are written, as in GetText.
                For y As Integer = 0 To LastUsedRow()
                    Dim last As Integer = _buf.Width - 1
                    ' last skips trailing blanks. A row of blanks gives -1, which writes no span
                    ' and only a line break.
                    While last >= 0 AndAlso _ch(y, last) = " "c
                        last -= 1
                    End While
                    For x As Integer = 0 To last
                        ' A new span starts at column 0 and wherever either colour changes, so a
                        ' row in one colour pair is one span.
                        If x = 0 OrElse _fg(y, x) <> _fg(y, x - 1) OrElse _bg(y, x) <> _bg(y, x - 1) Then
                            If x > 0 Then html.Append("</span>")
                            html.AppendFormat("<span style=""color:{0};background-color:{1}"">", ColorTranslator.ToHtml(ColorOf(_fg(y, x))), ColorTranslator.ToHtml(ColorOf(_bg(y, x))))
                        End If
                        ' HtmlEncode escapes characters such as < and &, so buffer text cannot
                        ' form markup.
                        html.Append(System.Net.WebUtility.HtmlEncode(_ch(y, x).ToString))
                    Next
                    If last >= 0 Then html.Append("</span>")
                    html.Append(vbCrLf)
                Next
            End SyncLock
            Return html.Append("</pre>").ToString
        End Function

        ''' <summary>
        ''' Picture of the console window.
        ''' </summary>
        Public Function CreateHardcopy() As Bitmap
            ' Bitmap needs positive sizes, so a hidden or collapsed p1 still gives a 1 x 1
            ' picture.
            Dim bmp As New Bitmap(Math.Max(1, p1.Width), Math.Max(1, p1.Height))
            p1.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
            Return bmp
        End Function

#End Region

#Region "Painting"

        Private _blink As Boolean

        ''' <summary>
        ''' Runs every 50 ms on the UI thread, so many writes between ticks cost one repaint, at
        ''' most 20 a second. While _frozen is set the flag stays set.
        ''' </summary>
        Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
            If _dirty AndAlso Not _frozen Then
                _dirty = False
                p1.Invalidate()
            End If
        End Sub

        Private Sub p1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles p1.Paint
            Dim g As Graphics = e.Graphics
            ' Clearing first fills the strip beyond the whole cells with the background.
            g.Clear(ColorOf(Background))
            Dim w As Size = WindowSize
            SyncLock _lock
                ' Row w.Height is included so the partly visible row below the whole rows is
                ' drawn; Exit For stops at the buffer's last row.
                For row As Integer = 0 To w.Height
                    Dim y As Integer = _winTop + row
                    If y >= _buf.Height Then Exit For
                    Dim x0 As Integer = 0
                    ' Cells are drawn in runs. A run ends where colours or selection change, or at
                    ' x = w.Width, which flushes the last run. OrElse stops before _fg(y, x) is
                    ' read at x = w.Width, a column that may lie outside the buffer.
                    For x As Integer = 1 To w.Width
                        If x = w.Width OrElse _fg(y, x) <> _fg(y, x0) OrElse _bg(y, x) <> _bg(y, x0) OrElse InSelection(x, y) <> InSelection(x0, y) Then
                            Dim chars(x - x0 - 1) As Char
                            For i As Integer = x0 To x - 1
                                chars(i - x0) = _ch(y, i)
                            Next
                            Dim fore As Color = ColorOf(_fg(y, x0)), back As Color = ColorOf(_bg(y, x0))
                            If InSelection(x0, y) Then
                                ' Selected cells swap foreground and background.
                                Dim t As Color = fore : fore = back : back = t
                            End If
                            ' Left edges are computed from the fractional width, so rounding does
                            ' not add up across a row. The width rounds up, so a run's background
                            ' leaves no gap.
                            Dim r As New Rectangle(CInt(x0 * _cellW), row * _cellH, CInt(Math.Ceiling((x - x0) * _cellW)), _cellH)
                            Using b As New SolidBrush(back)
                                g.FillRectangle(b, r)
                            End Using
                            ' NoPrefix draws & as itself rather than as an underline marker.
                            ' NoPadding keeps the text on the grid measured with the same flag.
                            TextRenderer.DrawText(g, New String(chars), _font, r.Location, fore, TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
                            x0 = x
                        End If
                    Next
                Next
                ' The cursor is a 2-pixel bar at the bottom of its cell. It is drawn only when
                ' shown, when p1 has focus and when its row is inside the window.
                If _cursorVisible AndAlso p1.Focused AndAlso _cy >= _winTop AndAlso _cy < _winTop + w.Height Then
                    Using b As New SolidBrush(ColorOf(Foreground))
                        g.FillRectangle(b, CInt(_cx * _cellW), (_cy - _winTop + 1) * _cellH - 2, CInt(_cellW), 2)
                    End Using
                End If
            End SyncLock
        End Sub

        Private Sub p1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles p1.Resize
            ' With canAutoAdjust the buffer width follows each resize.
            If canAutoAdjust Then UpdateSize(False)
            Changed()
        End Sub

        Private Sub p1_Focus(ByVal sender As Object, ByVal e As EventArgs) Handles p1.GotFocus, p1.LostFocus
            ' Repainting on a focus change shows or hides the cursor bar, which p1_Paint draws
            ' only while p1 has focus.
            p1.Invalidate()
        End Sub

        Private Sub p1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles p1.MouseWheel
            ' A wheel step of 120 scrolls 3 rows, upward for a positive Delta. WindowTop clamps at
            ' the buffer ends.
            WindowTop = _winTop - e.Delta \ 40
        End Sub

#End Region

#Region "Keyboard"

        Private Sub p1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles p1.KeyDown
            Dim cancel As Boolean = False
            ' Keys handled here must not also produce a KeyPress. Case Else switches this back so
            ' ordinary characters reach p1_KeyPress.
            e.SuppressKeyPress = True
            ' Select Case True takes the first true case, so order matters. Ctrl+C, Alt+Enter and
            ' Enter with a selection are tested before plain Enter, and the PageUp/PageDown scroll
            ' before the case that queues those keys.
            Select Case True
                Case e.KeyCode = Keys.C AndAlso e.Control
                    If _hasSel Then
                        CheckForSelection(True)
                        Return
                    End If
                    RaiseEvent onCtrlC(cancel)
                    ' A cancelled Ctrl+C becomes a copy request; otherwise it is a break for the
                    ' host.
                    If cancel Then RaiseEvent onClipCopy() Else SendBreak()
                Case (e.KeyCode = Keys.V AndAlso e.Control) OrElse (e.KeyCode = Keys.Insert AndAlso e.Shift)
                    InsertClipboard()
                Case e.KeyCode = Keys.Enter AndAlso e.Alt
                    RaiseEvent onALTENTER()
                Case e.KeyCode = Keys.PrintScreen AndAlso e.Control
                    RaiseEvent onPrintScreen()
                Case e.KeyCode = Keys.Enter AndAlso _hasSel
                    CheckForSelection(True)
                Case e.KeyCode = Keys.Escape
                    If _hasSel Then
                        CheckForSelection(False)
                    ElseIf onESCEvent IsNot Nothing Then
                        RaiseEvent onESC()
                    Else
                        SendEsc()
                    End If
                Case e.KeyCode = Keys.Enter
                    ' Plain Enter is queued as Cr, then reported through onEnter.
                    EnqueueKey(Keys.Enter, ControlChars.Cr)
                    RaiseEvent onEnter()
                ' Tab becomes a trigger only when it was added; otherwise it falls through to the
                ' queued Tab below.
                Case e.KeyCode = Keys.Tab AndAlso ListenTrigger AndAlso _triggers.Contains(vbTab)
                    RaiseEvent onTrigger(vbTab, cancel)
                Case (e.KeyCode = Keys.PageUp OrElse e.KeyCode = Keys.PageDown) AndAlso PGUPDOWNScrollsConsole
                    ' One page is the window height. With PGUPDOWNScrollsConsole off, these keys
                    ' are queued in the Home/End case instead.
                    WindowTop = _winTop + If(e.KeyCode = Keys.PageUp, -1, 1) * WindowSize.Height
                ' F1 to F24 and Left, Up, Right, Down are contiguous in Keys, so ranges catch
                ' them. Character 0 marks them as keys without text.
                Case e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F24
                    RaiseEvent onFunctionKey(e.KeyCode, cancel)
                    If Not cancel Then EnqueueKey(e.KeyCode, ChrW(0), State(e))
                Case e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down
                    RaiseEvent onCursorKey(e.KeyCode, cancel)
                    If Not cancel Then EnqueueKey(e.KeyCode, ChrW(0), State(e))
                Case e.KeyCode = Keys.Tab
                    EnqueueKey(Keys.Tab, ControlChars.Tab, State(e))
                Case e.KeyCode = Keys.Back
                    EnqueueKey(Keys.Back, ControlChars.Back, State(e))
                ' Home, End, Delete and Insert, plus PageUp/PageDown when they do not scroll, go
                ' in as keys without text.
                Case e.KeyCode = Keys.Home, e.KeyCode = Keys.End, e.KeyCode = Keys.Delete, e.KeyCode = Keys.Insert, e.KeyCode = Keys.PageUp, e.KeyCode = Keys.PageDown
                    EnqueueKey(e.KeyCode, ChrW(0), State(e))
                Case Else
                    e.SuppressKeyPress = False
            End Select
        End Sub

        Private Shared Function State(ByVal e As KeyEventArgs) As Integer
            ' Only the left-hand flags are set, so a right Ctrl or Alt is reported as left.
            Return If(e.Shift, Host.ControlKeyStates.ShiftPressed, 0) Or If(e.Control, Host.ControlKeyStates.LeftCtrlPressed, 0) Or If(e.Alt, Host.ControlKeyStates.LeftAltPressed, 0)
        End Function

        Private Sub p1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles p1.KeyPress
            e.Handled = True
            ' Control characters are left to p1_KeyDown, which queues Enter, Tab, Backspace and
            ' Escape itself.
            If e.KeyChar < " "c Then Return
            Dim cancel As Boolean = False
            ' A trigger key is reported instead of typed.
            If ListenTrigger AndAlso _triggers.Contains(e.KeyChar.ToString) Then
                RaiseEvent onTrigger(e.KeyChar.ToString, cancel)
            Else
                EnqueueKey(0, e.KeyChar)
            End If
        End Sub

#End Region

#Region "Mouse: selection, moving the form, menu"

        ''' <summary>
        ''' _selA is where the drag began and _selB where it is now; either may be the larger on
        ''' each axis.
        ''' </summary>
        Private _hasSel, _selecting As Boolean
        Private _selA, _selB As Point
        Private _moveStart As Point

        Private Function CellAt(ByVal p As Point) As Point
            ' Converts a pixel to a cell in buffer coordinates. With 8.0 x 16 cells and _winTop
            ' 100, point (20, 40) is column 2, row 102.
            Return New Point(CInt(Math.Floor(p.X / _cellW)), _winTop + p.Y \ _cellH)
        End Function

        Private Function InSelection(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Not _hasSel Then Return False
            ' A block selection: every cell in the rectangle between the two corners, not running
            ' lines of text.
            Return x >= Math.Min(_selA.X, _selB.X) AndAlso x <= Math.Max(_selA.X, _selB.X) AndAlso y >= Math.Min(_selA.Y, _selB.Y) AndAlso y <= Math.Max(_selA.Y, _selB.Y)
        End Function

        Public Function isSelection() As Boolean
            Return _hasSel
        End Function

        ''' <summary>
        ''' Ends a QuickEdit selection; copy puts its text on the clipboard first.
        ''' </summary>
        Public Sub CheckForSelection(ByVal copy As Boolean)
            If Not _hasSel Then Return
            If copy Then
                Dim sb As New System.Text.StringBuilder
                ' Corners are ordered and made inclusive: corners (5, 3) and (2, 7) give a 4 x 5
                ' rect at (2, 3).
                Dim rect As New Rectangle(Math.Min(_selA.X, _selB.X), Math.Min(_selA.Y, _selB.Y), Math.Abs(_selA.X - _selB.X) + 1, Math.Abs(_selA.Y - _selB.Y) + 1)
                Dim cells As Host.BufferCell(,) = GetCells(rect)
                For y As Integer = 0 To rect.Height - 1
                    Dim line As New System.Text.StringBuilder
                    For x As Integer = 0 To rect.Width - 1
                        line.Append(cells(y, x).Character)
                    Next
                    ' Trailing blanks are cut from each line, and lines are joined with CrLf, with
                    ' none after the last.
                    sb.Append(line.ToString.TrimEnd())
                    If y < rect.Height - 1 Then sb.Append(vbCrLf)
                Next
                ' Clipboard.SetText throws on an empty string, so an all-blank selection copies
                ' nothing.
                If sb.Length > 0 Then Clipboard.SetText(sb.ToString)
            End If
            _hasSel = False
            _selecting = False
            ' A one-off selection ends here whether or not it was copied, and the main window is
            ' told.
            If _oneQuickEdit Then
                _oneQuickEdit = False
                RaiseEvent onOneQuickEditDone()
            End If
            Changed()
        End Sub

        Private Sub p1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles p1.MouseDown
            If e.Button = MouseButtons.Left Then
                If _quickEdit OrElse _oneQuickEdit Then
                    ' Pressing starts a one-cell selection at once; MouseMove stretches it.
                    _selA = CellAt(e.Location) : _selB = _selA
                    _hasSel = True : _selecting = True
                    Changed()
                ElseIf _moveForm IsNot Nothing Then
                    ' The press point is kept in p1 coordinates for moving the form.
                    _moveStart = e.Location
                End If
            ElseIf e.Button = MouseButtons.Right Then
                ' A right click copies a selection, pastes in QuickEdit mode, or else opens the
                ' menu.
                If _hasSel Then
                    CheckForSelection(True)
                ElseIf _quickEdit Then
                    InsertClipboard()
                Else
                    _menu.Show(p1, e.Location)
                End If
            End If
        End Sub

        Private Sub p1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles p1.MouseMove
            ' Only a held left button selects or drags.
            If e.Button <> MouseButtons.Left Then Return
            If _selecting Then
                _selB = CellAt(e.Location)
                Changed()
            ElseIf _moveForm IsNot Nothing Then
                ' p1 moves with the form, so the pointer's offset from the press point is the
                ' distance still to move. Adding it each time keeps the press point under the
                ' pointer.
                _moveForm.Location += New Size(e.X - _moveStart.X, e.Y - _moveStart.Y)
            End If
        End Sub

        Private Sub p1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles p1.MouseUp
            ' Releasing stops the stretching; the selection stays until CheckForSelection.
            _selecting = False
        End Sub

        Private Sub p1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles p1.DoubleClick
            RaiseEvent onDoubleClick()
        End Sub

        ''' <summary>
        ''' The console menu; its entries ask the main window through onMenuRequest.
        ''' </summary>
        Private Sub _menu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles _menu.Opening
            ' The menu is rebuilt at each opening from the main window's answers, so its checks
            ' show the current state.
            Dim topmost, variables As Integer
            RaiseEvent onMenuRequest(Request.GetAlwaysOnTop, topmost)
            RaiseEvent onMenuRequest(Request.GetVariableState, variables)
            _menu.Items.Clear()
            _menu.Items.Add("Paste", Nothing, Sub() InsertClipboard())
            _menu.Items.Add(New ToolStripSeparator)
            ' The lambda keeps the state read at opening and asks for the opposite.
            CType(_menu.Items.Add("Always on Top", Nothing, Sub() Ask(Request.SetAlywaysOnTop, If(topmost = 0, 1, 0))), ToolStripMenuItem).Checked = (topmost <> 0)
            Dim opacity As ToolStripMenuItem = CType(_menu.Items.Add("Opacity"), ToolStripMenuItem)
            For Each percent As Integer In New Integer() {100, 90, 80, 70, 60}
                ' p copies the loop value, so each entry's lambda keeps its own percentage.
                Dim p As Integer = percent
                opacity.DropDownItems.Add(p & "%", Nothing, Sub() Ask(Request.SetOpacity, p))
            Next
            CType(_menu.Items.Add("Variables", Nothing, Sub() Ask(Request.ResetVariableToolWindows, 0)), ToolStripMenuItem).Checked = (variables <> 0)
            ' Exit Mini Mode appears only while the restore button is visible.
            If CloseButtonVisible Then _menu.Items.Add("Exit Mini Mode", Nothing, Sub() Ask(Request.ExitMiniMode, 0))
        End Sub

        Private Sub Ask(ByVal r As Request, ByVal data As Integer)
            ' data goes ByRef to the event, but any reply is discarded.
            RaiseEvent onMenuRequest(r, data)
        End Sub

#End Region

    End Class
End Namespace
