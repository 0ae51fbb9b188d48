Imports System.Management.Automation
Imports PSP.ST.Components

Namespace NativeAPI
    ''' <summary>
    ''' The program's own console calls. No Windows DLLs are used: the calls that fed the Windows
    ''' console act on the program's console control (ConsoleControl.Current) instead, so typed and
    ''' sent text reaches the host the same way. Handles are plain tokens.
    ''' </summary>
    Friend Module Native

        Public Const STD_INPUT_HANDLE As UInteger = 4294967286UI
        Public Const SM_CXVSCROLL As Integer = 2
        Private Const WM_SETREDRAW As Integer = &HB
        Private Const WM_KEYDOWN As Integer = &H100
        Private Const SWP_NOSIZE As Integer = 1
        Private Const SWP_NOMOVE As Integer = 2

        <Flags()> _
        Public Enum ConsoleModes
            Insert = &H20
            Extended = &H80
        End Enum

        Public Enum StdHandle
            InputHandle = -10
            OutputHandle = -11
        End Enum

        Public Structure Coord
            Public X As Short
            Public Y As Short
        End Structure

        Public Structure SMALL_RECT
            Public Left As Short
            Public Top As Short
            Public Right As Short
            Public Bottom As Short
        End Structure

        Public Structure CONSOLE_SCREEN_BUFFER_INFO
            Public BufferSize As Coord
            Public CursorPosition As Coord
            Public WindowRect As SMALL_RECT
        End Structure

        Public Structure CHAR_INFO
            Public UnicodeChar As Short
        End Structure

        Public Structure KEY_INPUT_RECORD
            Public bKeyDown As Boolean
            Public wRepeatCount As Short
            Public wVirtualKeyCode As Short
            Public wVirtualScanCode As Short
            Public UnicodeChar As Char
            Public dwControlKeyState As Integer
        End Structure

        Public Structure CONSOLE_FONT_INFO
            Public nFont As Integer
        End Structure

#Region "Sending input to the console"

        ''' <summary>
        ''' Queues the key count times, as if typed. code is a Keys value (27 Escape, 36 Home,
        ''' 37 Left, 39 Right, 46 Delete, ...).
        ''' </summary>
        Sub SendVKCode(ByVal code As Integer, ByVal count As Integer)
            For i As Integer = 1 To count
                Con.EnqueueKey(code, ChrW(0))
            Next
        End Sub

        ''' <summary>
        ''' Types the text; vbCr, vbLf or vbCrLf is one Enter, vbBack Backspace, vbTab Tab.
        ''' </summary>
        Sub SendText(ByVal text As String)
            Con.TypeText(text)
        End Sub

        Sub SendChar(ByVal c As String)
            Con.TypeText(c)
        End Sub

        Sub SendTab()
            Con.TypeText(ControlChars.Tab)
        End Sub

        ''' <summary>
        ''' Ctrl+C: the console's break.
        ''' </summary>
        Sub GenerateCTRL()
            Con.SendBreak()
        End Sub

        Function WriteConsoleInput(ByVal hConsoleInput As IntPtr, ByVal buffer As KEY_INPUT_RECORD, ByVal length As Integer, ByRef written As Integer) As Boolean
            written = 0
            If buffer.bKeyDown Then
                For i As Integer = 1 To Math.Max(1, CInt(buffer.wRepeatCount))
                    Con.EnqueueKey(buffer.wVirtualKeyCode, buffer.UnicodeChar, buffer.dwControlKeyState)
                Next
            End If
            written = length
            Return True
        End Function

        Function FlushConsoleInputBuffer(ByVal hConsoleInput As IntPtr) As Boolean
            Con.FlushInput()
            Return True
        End Function

        ''' <summary>
        ''' WM_KEYDOWN to the console window queues the key; WM_SETREDRAW on repaints the control.
        ''' </summary>
        Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            If msg = WM_KEYDOWN AndAlso hWnd = GetConsoleWindow() Then
                SendVKCode(wParam.ToInt32, Math.Max(1, lParam.ToInt32 And &HFFFF))
            ElseIf msg = WM_SETREDRAW AndAlso wParam <> IntPtr.Zero Then
                Dim c As Control = Control.FromHandle(hWnd)
                If c IsNot Nothing Then c.Invalidate(True)
            End If
            Return IntPtr.Zero
        End Function

        Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
            Return SendMessage(hWnd, msg, New IntPtr(wParam), New IntPtr(lParam))
        End Function

        Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Boolean, ByVal lParam As Integer) As IntPtr
            Return SendMessage(hWnd, msg, New IntPtr(If(wParam, 1, 0)), New IntPtr(lParam))
        End Function

#End Region

#Region "Console"

        Private ReadOnly Property Con() As ConsoleControl
            Get
                AllocConsole()
                Return ConsoleControl.Current
            End Get
        End Property

        ''' <summary>
        ''' Creates the console control when the process has none yet.
        ''' </summary>
        Function AllocConsole() As Boolean
            If ConsoleControl.Current Is Nothing Then ConsoleControl.Current = New ConsoleControl
            Return True
        End Function

        ''' <summary>
        ''' The console text surface, or Zero while it has no window.
        ''' </summary>
        Function GetConsoleWindow() As IntPtr
            Dim c As ConsoleControl = ConsoleControl.Current
            If c Is Nothing OrElse Not c.p1.IsHandleCreated Then Return IntPtr.Zero
            Return c.p1.Handle
        End Function

        Function GetStdHandle(ByVal handle As StdHandle) As IntPtr
            Return New IntPtr(CInt(handle))
        End Function

        Function GetStdHandle(ByVal handle As UInteger) As IntPtr
            Return New IntPtr(CInt(CLng(handle) - &H100000000L))
        End Function

        ''' <summary>
        ''' Returns the title length; 0 when there is none.
        ''' </summary>
        Function GetConsoleTitle(ByVal title As System.Text.StringBuilder, ByVal size As UInteger) As UInteger
            Dim t As String = Con.Title
            If t.Length >= size Then t = t.Substring(0, CInt(size) - 1)
            title.Length = 0
            title.Append(t)
            Return CUInt(t.Length)
        End Function

        ''' <summary>
        ''' Copies the characters of readRegion (its edges included) into buffer, bufferSize.X
        ''' cells a row from bufferCoord on; cells past the end of buffer are left out.
        ''' </summary>
        Function ReadConsoleOutput(ByVal hConsoleOutput As IntPtr, ByVal buffer As CHAR_INFO(), ByVal bufferSize As Coord, ByVal bufferCoord As Coord, ByRef readRegion As SMALL_RECT) As Boolean
            Dim cells As Host.BufferCell(,) = Con.GetCells(Rectangle.FromLTRB(readRegion.Left, readRegion.Top, readRegion.Right + 1, readRegion.Bottom + 1))
            For y As Integer = 0 To cells.GetLength(0) - 1
                For x As Integer = 0 To cells.GetLength(1) - 1
                    Dim i As Integer = (bufferCoord.Y + y) * bufferSize.X + bufferCoord.X + x
                    If i < buffer.Length Then buffer(i).UnicodeChar = BitConverter.ToInt16(BitConverter.GetBytes(cells(y, x).Character), 0)
                Next
            Next
            Return True
        End Function

        Function GetCurrentConsoleFont(ByVal hConsoleOutput As IntPtr, ByVal bMaximumWindow As Boolean, ByRef lpConsoleCurrentFont As CONSOLE_FONT_INFO) As Boolean
            lpConsoleCurrentFont.nFont = 0
            Return True
        End Function

        Function GetConsoleFontSize(ByVal hConsoleOutput As IntPtr, ByVal nFont As Integer) As Coord
            Dim s As Size = GetCurrentFontSize()
            Return New Coord With {.X = CShort(s.Width), .Y = CShort(s.Height)}
        End Function

        ''' <summary>
        ''' Size of one character cell in pixels.
        ''' </summary>
        Function GetCurrentFontSize() As Size
            Return Con.CellSize
        End Function

        Function CreateHostException(ByVal win32Error As Integer, ByVal errorId As String, ByVal category As ErrorCategory, ByVal message As String) As Host.HostException
            Dim inner As New System.ComponentModel.Win32Exception(win32Error)
            Return New Host.HostException(String.Format(message, inner.Message, win32Error), inner, errorId, category)
        End Function

#End Region

#Region "Windows"

        Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
            Dim c As Control = Control.FromHandle(hWnd)
            If c Is Nothing Then Return False
            ' SW_SHOWNA (8) shows the window without activating it: shown while disabled, it takes
            ' no focus, so the keyboard focus stays where it was.
            If nCmdShow = 8 Then c.Enabled = False
            c.Visible = (nCmdShow <> 0)
            If nCmdShow = 8 Then c.Enabled = True
            Return True
        End Function

        Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
            Dim c As Control = Control.FromHandle(hWnd)
            If c Is Nothing Then Return False
            If (uFlags And SWP_NOMOVE) = 0 Then c.Location = New Point(x, y)
            If (uFlags And SWP_NOSIZE) = 0 Then c.Size = New Size(cx, cy)
            Return True
        End Function

        ''' <summary>
        ''' The console text starts at the window's origin, so there is no offset.
        ''' </summary>
        Function GetWindowHorizontalOffset() As Integer
            Return 0
        End Function

        Function GetWindowVerticalOffset() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Screen position of the window's client origin.
        ''' </summary>
        Function GetWindowLocation(ByVal hWnd As IntPtr) As Point
            Dim c As Control = Control.FromHandle(hWnd)
            If c Is Nothing AndAlso ConsoleControl.Current IsNot Nothing Then c = ConsoleControl.Current.p1
            If c Is Nothing Then Return Point.Empty
            Return c.PointToScreen(Point.Empty)
        End Function

        Function GetForegroundWindow() As IntPtr
            Dim f As Form = Form.ActiveForm
            If f Is Nothing Then Return IntPtr.Zero
            Return f.Handle
        End Function

        Function GetSystemMetrics(ByVal index As Integer) As Integer
            If index = SM_CXVSCROLL Then Return SystemInformation.VerticalScrollBarWidth
            Return 0
        End Function

#End Region

    End Module
End Namespace
