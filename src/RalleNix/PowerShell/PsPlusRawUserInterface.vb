Imports System.Management.Automation.Host
Imports ConsoleView = PSP.ST.Components.ConsoleControl

Namespace RalleNix.PowerShell
    ''' <summary>
    ''' The host's raw console: the screen buffer, cursor, colours and keys of the program's
    ''' console control.
    ''' </summary>
    Friend Class PsPlusRawUserInterface
        Inherits PSHostRawUserInterface

        ''' <summary>
        ''' Kept only in this field: the setter never reaches the console control, so the getter
        ''' returns the last value set, or 25 before any set.
        ''' </summary>
        Private _cursorSize As Integer = 25

        Private ReadOnly Property Con() As ConsoleView
            Get
                ' Every member of this class reaches the control through this property, so each
                ' access calls AllocConsole again before returning ConsoleView.Current; the
                ' control is not cached here.
                NativeAPI.Native.AllocConsole()
                Return ConsoleView.Current
            End Get
        End Property

        ''' <summary>
        ''' Colours are read and written straight on the control; ReadKey echoes in whatever these
        ''' currently are.
        ''' </summary>
        Public Overrides Property ForegroundColor() As ConsoleColor
            Get
                Return Con.Foreground
            End Get
            Set(ByVal value As ConsoleColor)
                Con.Foreground = value
            End Set
        End Property

        Public Overrides Property BackgroundColor() As ConsoleColor
            Get
                Return Con.Background
            End Get
            Set(ByVal value As ConsoleColor)
                Con.Background = value
            End Set
        End Property

        ''' <summary>
        ''' Coordinates and Point are mapped field for field with no offset, so column 5 of row 2 is
        ''' (5, 2) on both sides.
        ''' </summary>
        Public Overrides Property CursorPosition() As Coordinates
            Get
                Dim p As System.Drawing.Point = Con.CursorPosition
                Return New Coordinates(p.X, p.Y)
            End Get
            Set(ByVal value As Coordinates)
                Con.CursorPosition = New System.Drawing.Point(value.X, value.Y)
            End Set
        End Property

        ''' <summary>
        ''' Only the vertical scroll is kept: the X of a set value is dropped and the getter always
        ''' reports 0 for X, so setting (10, 40) reads back as (0, WindowTop).
        ''' </summary>
        Public Overrides Property WindowPosition() As Coordinates
            Get
                Return New Coordinates(0, Con.WindowTop)
            End Get
            Set(ByVal value As Coordinates)
                Con.WindowTop = value.Y
            End Set
        End Property

        Public Overrides Property CursorSize() As Integer
            Get
                Return _cursorSize
            End Get
            Set(ByVal value As Integer)
                _cursorSize = value
            End Set
        End Property

        Public Overrides Property BufferSize() As Size
            Get
                Dim s As System.Drawing.Size = Con.BufferSize
                Return New Size(s.Width, s.Height)
            End Get
            Set(ByVal value As Size)
                Con.BufferSize = New System.Drawing.Size(value.Width, value.Height)
            End Set
        End Property

        ''' <summary>
        ''' The window is the console control; its size follows the control, not this setting.
        ''' </summary>
        Public Overrides Property WindowSize() As Size
            Get
                Dim s As System.Drawing.Size = Con.WindowSize
                Return New Size(s.Width, s.Height)
            End Get
            Set(ByVal value As Size)
            End Set
        End Property

        ''' <summary>
        ''' Both maximum sizes report the current window size, so a host asking for the largest
        ''' window gets the control's present size.
        ''' </summary>
        Public Overrides ReadOnly Property MaxWindowSize() As Size
            Get
                Return WindowSize
            End Get
        End Property

        Public Overrides ReadOnly Property MaxPhysicalWindowSize() As Size
            Get
                Return WindowSize
            End Get
        End Property

        Public Overrides ReadOnly Property KeyAvailable() As Boolean
            Get
                Return Con.KeyAvailable
            End Get
        End Property

        Public Overrides Property WindowTitle() As String
            Get
                Return Con.Title
            End Get
            Set(ByVal value As String)
                Con.Title = value
                ' After the control's title changes, the new text also goes to the host control's
                ' _onTitleChange when _hostControl is set; the getter reads only the control's
                ' title.
                If PSP.Components.PlusHost.main._hostControl IsNot Nothing Then PSP.Components.PlusHost.main._hostControl._onTitleChange(value)
            End Set
        End Property

        ''' <summary>
        ''' Waits for a key; unless NoEcho is given its character is shown.
        ''' </summary>
        Public Overrides Function ReadKey(ByVal options As ReadKeyOptions) As KeyInfo
            Dim k As KeyInfo = Con.ReadKey()
            ' Echo happens only when the NoEcho bit is clear and the character is at or above a
            ' space, so control characters such as carriage return (13) are never written; with
            ' IncludeKeyDown and the 'a' key the character is written in the current colours,
            ' while IncludeKeyDown Or NoEcho writes nothing.
            If (options And ReadKeyOptions.NoEcho) = 0 AndAlso k.Character >= " "c Then Con.Write(k.Character, Con.Foreground, Con.Background)
            Return k
        End Function

        Public Overrides Sub FlushInputBuffer()
            Con.FlushInput()
        End Sub

        Public Overrides Sub SetBufferContents(ByVal origin As Coordinates, ByVal contents As BufferCell(,))
            ' The cell array is handed to the control as it is, placed at origin.
            Con.SetCells(New System.Drawing.Point(origin.X, origin.Y), contents)
        End Sub

        ''' <summary>
        ''' Fills the rectangle (inclusive edges); a Left of -1 means the whole buffer.
        ''' </summary>
        Public Overrides Sub SetBufferContents(ByVal rectangle As Rectangle, ByVal fill As BufferCell)
            ' Only the fill cell's character and two colours are passed; the rectangle goes
            ' through ToDrawing, so its edges are inclusive here.
            Con.Fill(ToDrawing(rectangle), fill.Character, fill.ForegroundColor, fill.BackgroundColor)
        End Sub

        Public Overrides Function GetBufferContents(ByVal rectangle As Rectangle) As BufferCell(,)
            Return Con.GetCells(ToDrawing(rectangle))
        End Function

        Public Overrides Sub ScrollBufferContents(ByVal source As Rectangle, ByVal destination As Coordinates, ByVal clip As Rectangle, ByVal fill As BufferCell)
            ' The source goes through ToDrawing like the other rectangle calls, and the fill
            ' cell's character and colours are passed to the control's Scroll.
            Con.Scroll(ToDrawing(source), New System.Drawing.Point(destination.X, destination.Y), fill.Character, fill.ForegroundColor, fill.BackgroundColor)
        End Sub

        ''' <summary>
        ''' The whole screen buffer.
        ''' </summary>
        Friend Function GetAllBufferContents() As BufferCell(,)
            ' Built directly as a System.Drawing rectangle from the origin with the buffer's width
            ' and height, so it needs no ToDrawing; a 120 by 3000 buffer gives Rectangle(0, 0,
            ' 120, 3000).
            Return Con.GetCells(New System.Drawing.Rectangle(System.Drawing.Point.Empty, Con.BufferSize))
        End Function

        Private Shared Function ToDrawing(ByVal r As Rectangle) As System.Drawing.Rectangle
            ' A Left of -1 becomes the sentinel Rectangle(-1, -1, 0, 0), and the other edges are
            ' not read.
            If r.Left = -1 Then Return New System.Drawing.Rectangle(-1, -1, 0, 0)
            ' PowerShell rectangles include their Right and Bottom edges while FromLTRB treats
            ' them as exclusive, so 1 is added: Left 0, Top 0, Right 79, Bottom 24 becomes an 80
            ' by 25 rectangle.
            Return System.Drawing.Rectangle.FromLTRB(r.Left, r.Top, r.Right + 1, r.Bottom + 1)
        End Function

    End Class
End Namespace
