' Replacement for the MRG LoadingCircle control: a ring of spokes that turns while Active is True.
Imports System.Drawing.Drawing2D

Namespace MRG.Controls.UI

    Public Class LoadingCircle
        Inherits Control

        ''' <summary>
        ''' Only Custom and MacOSX exist in this stub, unlike the MRG control, which also offers
        ''' Firefox and IE7 presets. Here only MacOSX changes the geometry, setting the radii to 5
        ''' and 11, the spokes to 12 and the thickness to 2.
        ''' </summary>
        Public Enum StylePresets
            Custom
            MacOSX
        End Enum

        Private ReadOnly _timer As New Timer()
        Private _active As Boolean
        Private _color As Color = Color.DarkGray
        Private _innerRadius As Integer = 5
        Private _outerRadius As Integer = 11
        Private _spokes As Integer = 12
        Private _thickness As Integer = 2
        Private _position As Integer
        Private _preset As StylePresets = StylePresets.Custom

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
            _timer.Interval = 100
            AddHandler _timer.Tick, AddressOf TimerTick
        End Sub

        ''' <summary>While True the spokes turn; when False the control stands still.</summary>
        Public Property Active As Boolean
            Get
                Return _active
            End Get
            Set(ByVal value As Boolean)
                _active = value
                _timer.Enabled = value
                Invalidate()
            End Set
        End Property

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
                Invalidate()
            End Set
        End Property

        Public Property InnerCircleRadius As Integer
            Get
                Return _innerRadius
            End Get
            Set(ByVal value As Integer)
                _innerRadius = value
                Invalidate()
            End Set
        End Property

        Public Property OuterCircleRadius As Integer
            Get
                Return _outerRadius
            End Get
            Set(ByVal value As Integer)
                _outerRadius = value
                Invalidate()
            End Set
        End Property

        Public Property NumberSpoke As Integer
            Get
                Return _spokes
            End Get
            Set(ByVal value As Integer)
                If value > 0 Then _spokes = value
                _position = _position Mod _spokes
                Invalidate()
            End Set
        End Property

        Public Property SpokeThickness As Integer
            Get
                Return _thickness
            End Get
            Set(ByVal value As Integer)
                _thickness = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Milliseconds between two steps of the turn.</summary>
        Public Property RotationSpeed As Integer
            Get
                Return _timer.Interval
            End Get
            Set(ByVal value As Integer)
                If value > 0 Then _timer.Interval = value
            End Set
        End Property

        Public Property StylePreset As StylePresets
            Get
                Return _preset
            End Get
            Set(ByVal value As StylePresets)
                _preset = value
                If value = StylePresets.MacOSX Then
                    _innerRadius = 5
                    _outerRadius = 11
                    _spokes = 12
                    _thickness = 2
                    Invalidate()
                End If
            End Set
        End Property

        Private Sub TimerTick(ByVal sender As Object, ByVal e As EventArgs)
            _position = (_position + 1) Mod _spokes
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim cx As Single = Width / 2.0F
            Dim cy As Single = Height / 2.0F
            For i As Integer = 0 To _spokes - 1
                ' The spoke at the current position is drawn in full colour, the ones behind it fade out.
                Dim age As Integer = (_position - i + _spokes) Mod _spokes
                Dim alpha As Integer = If(_active, 255 - age * 200 \ _spokes, 80)
                Dim angle As Double = 2 * Math.PI * i / _spokes
                Using pen As New Pen(Color.FromArgb(alpha, _color), _thickness)
                    pen.StartCap = LineCap.Round
                    pen.EndCap = LineCap.Round
                    e.Graphics.DrawLine(pen, cx + CSng(Math.Cos(angle) * _innerRadius), cy + CSng(Math.Sin(angle) * _innerRadius),
                                        cx + CSng(Math.Cos(angle) * _outerRadius), cy + CSng(Math.Sin(angle) * _outerRadius))
                End Using
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
