' Replacement for the DevComponents DotNetBar library: tab strip, tab control, tabs and tab panels.

Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    ''' <summary>One tab of a tab strip or tab control.</summary>
    <DesignTimeVisible(False), ToolboxItem(False)> _
    Public Class TabItem
        Inherits Component

        Private _text As String = ""
        Private _visible As Boolean = True
        Friend _owner As TabStrip

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Image As Image
        Public Property Tooltip As String = ""
        Public Property Id As String = ""

        ''' <summary>The panel shown while this tab is selected.</summary>
        Public Property AttachedControl As Control

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If _owner IsNot Nothing Then _owner.Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If _owner IsNot Nothing Then _owner.OnTabsChanged()
            End Set
        End Property

        Public ReadOnly Property Parent As TabStrip
            Get
                Return _owner
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    ''' <summary>The tabs of a tab strip.</summary>
    Public Class TabsCollection
        Inherits Collection(Of TabItem)

        Private ReadOnly _owner As TabStrip

        Friend Sub New(owner As TabStrip)
            _owner = owner
        End Sub

        Public Sub AddRange(tabs As TabItem())
            For Each t In tabs
                Add(t)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As TabItem
            Get
                Return Me.FirstOrDefault(Function(t) t.Name = name)
            End Get
        End Property

        Public Overloads Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As TabItem)
            MyBase.InsertItem(index, item)
            item._owner = _owner
            ' A tab control shows the panel of a tab added to it.
            Dim tc = TryCast(_owner.Parent, TabControl)
            If tc IsNot Nothing AndAlso item.AttachedControl IsNot Nothing AndAlso item.AttachedControl.Parent IsNot tc Then tc.Controls.Add(item.AttachedControl)
            _owner.OnTabsChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As TabItem)
            MyBase.SetItem(index, item)
            item._owner = _owner
            _owner.OnTabsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index)._owner = Nothing
            MyBase.RemoveItem(index)
            _owner.OnTabsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each t In Me
                t._owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.OnTabsChanged()
        End Sub
    End Class

    Public Class TabStripActionEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public ReadOnly Property TabItem As TabItem
        Public Sub New(tab As TabItem)
            TabItem = tab
        End Sub
    End Class

    ''' <summary>A row of tabs drawn by the control itself; the user selects a tab or closes it with its close mark.</summary>
    <ToolboxItem(False)> _
    Public Class TabStrip
        Inherits Control

        Public Delegate Sub SelectedTabChangedEventHandler(sender As Object, e As TabStripTabChangedEventArgs)
        Public Delegate Sub SelectedTabChangingEventHandler(sender As Object, e As TabStripTabChangingEventArgs)
        Public Delegate Sub UserActionEventHandler(sender As Object, e As TabStripActionEventArgs)

        Private ReadOnly _tabs As TabsCollection
        Private _selected As TabItem
        Private _hot As TabItem
        Private _pendingIndex As Integer = -1
        Private _rects As New List(Of KeyValuePair(Of TabItem, Rectangle))
        Private _first As Integer
        Private _bringSelected As Boolean
        Private _more As Boolean

        Public Event SelectedTabChanged As SelectedTabChangedEventHandler
        Public Event SelectedTabChanging As SelectedTabChangingEventHandler
        Public Event TabItemClose As UserActionEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _tabs = New TabsCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property Tabs As TabsCollection
            Get
                Return _tabs
            End Get
        End Property

        ''' <summary>
        ''' Style is stored but never read: the strip always paints flat rectangles in system
        ''' colors, whereas in DotNetBar the tab style changes how the tabs look.
        ''' </summary>
        Public Property Style As eTabStripStyle
        Public Property TabAlignment As eTabStripAlignment
        Public Property CloseButtonVisible As Boolean
        ''' <summary>
        ''' CloseButtonPosition is stored but never read: close marks are always drawn at the right
        ''' end of each tab and of the strip, whereas DotNetBar places them according to this
        ''' setting.
        ''' </summary>
        Public Property CloseButtonPosition As eTabCloseButtonPosition = eTabCloseButtonPosition.Right
        Public Property CloseButtonOnTabsVisible As Boolean
        Public Property CloseButtonOnTabsAlwaysDisplayed As Boolean
        Public Property TabCloseButtonHot As Image
        Public Property TabCloseButtonNormal As Image
        ''' <summary>
        ''' CanReorderTabs is only stored, so tabs cannot be dragged into a new order here, unlike
        ''' DotNetBar, which lets the user drag tabs when it is True.
        ''' </summary>
        Public Property CanReorderTabs As Boolean
        Public Property SelectedTabFont As Font
        Public Property ImageList As ImageList
        ''' <summary>
        ''' Painting never reads ColorScheme, so the colors come only from SystemColors, whereas
        ''' DotNetBar colors its tabs from the color scheme.
        ''' </summary>
        Public Property ColorScheme As New ColorScheme

        Public Property SelectedTab As TabItem
            Get
                Return _selected
            End Get
            Set(value As TabItem)
                If value Is _selected Then Return
                If value IsNot Nothing AndAlso Not _tabs.Contains(value) Then Return
                Dim ce As New TabStripTabChangingEventArgs(_selected, value)
                RaiseEvent SelectedTabChanging(Me, ce)
                If ce.Cancel Then Return
                Dim old = _selected
                _selected = value
                _bringSelected = True
                Invalidate()
                RaiseEvent SelectedTabChanged(Me, New TabStripTabChangedEventArgs(old, value))
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, _tabs.IndexOf(_selected))
            End Get
            Set(value As Integer)
                ' An index set before its tab is added (as designer code does) is applied when the tab comes.
                _pendingIndex = If(value >= _tabs.Count, value, -1)
                SelectedTab = If(value >= 0 AndAlso value < _tabs.Count, _tabs(value), Nothing)
            End Set
        End Property

        ''' <summary>The tab at a point of the strip, or Nothing.</summary>
        Public Function HitTest(x As Integer, y As Integer) As TabItem
            For Each kv In _rects
                If kv.Value.Contains(x, y) Then Return kv.Key
            Next
            Return Nothing
        End Function

        ''' <summary>Selects a tab without raising the change events.</summary>
        Friend Sub SetSelectedSilently(tab As TabItem)
            _selected = tab
            _bringSelected = True
            Invalidate()
        End Sub

        Friend Sub OnTabsChanged()
            If _pendingIndex >= 0 AndAlso _pendingIndex < _tabs.Count Then
                Dim i = _pendingIndex
                _pendingIndex = -1
                SelectedTab = _tabs(i)
            End If
            If _selected IsNot Nothing AndAlso (Not _tabs.Contains(_selected) OrElse Not _selected.Visible) Then
                Dim nextTab = _tabs.FirstOrDefault(Function(t) t.Visible)
                Dim old = _selected
                _selected = nextTab
                RaiseEvent SelectedTabChanged(Me, New TabStripTabChangedEventArgs(old, nextTab))
            End If
            Invalidate()
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 24)
            End Get
        End Property

        Private Function ShowClose(t As TabItem) As Boolean
            Return CloseButtonOnTabsVisible AndAlso (CloseButtonOnTabsAlwaysDisplayed OrElse t Is _selected OrElse t Is _hot)
        End Function

        ''' <summary>
        ''' The tabs from the first shown one that fit; when not all fit, scroll buttons take the
        ''' right end and a newly selected tab is scrolled into view.
        ''' </summary>
        Private Sub CalcRects(g As Graphics)
            _rects.Clear()
            Dim shown = _tabs.Where(Function(t) t.Visible).ToList()
            Dim widths As New List(Of Integer)
            For Each t In shown
                Dim f = If(t Is _selected AndAlso SelectedTabFont IsNot Nothing, SelectedTabFont, Font)
                Dim w = TextRenderer.MeasureText(g, t.Text, f).Width + 12
                If t.Image IsNot Nothing Then w += 20
                If CloseButtonOnTabsVisible Then w += 16
                widths.Add(w + 1)
            Next
            Dim room = Width - 2 - If(CloseButtonVisible, 20, 0)
            _more = widths.Sum() > room
            If _more Then room = ScrollRect(False).Left - 2
            Dim sel = shown.IndexOf(_selected)
            If _bringSelected AndAlso sel >= 0 Then
                _first = Math.Min(_first, sel)
                While _first < sel AndAlso widths.GetRange(_first, sel - _first + 1).Sum() > room
                    _first += 1
                End While
            End If
            _bringSelected = False
            _first = If(_more, Math.Max(0, Math.Min(_first, shown.Count - 1)), 0)
            Dim x = 2
            For i = _first To shown.Count - 1
                If x + widths(i) > room + 1 AndAlso i > _first Then Exit For
                _rects.Add(New KeyValuePair(Of TabItem, Rectangle)(shown(i), New Rectangle(x, 2, widths(i) - 1, Height - 4)))
                x += widths(i)
            Next
        End Sub

        ''' <summary>The button that scrolls the tabs left, or right.</summary>
        Private Function ScrollRect(right As Boolean) As Rectangle
            Return New Rectangle(Width - If(CloseButtonVisible, 20, 0) - If(right, 16, 32), (Height - 16) \ 2, 16, 16)
        End Function

        Private Function StripCloseRect() As Rectangle
            Return New Rectangle(Width - 18, (Height - 14) \ 2, 14, 14)
        End Function

        Private Function CloseRect(r As Rectangle) As Rectangle
            Return New Rectangle(r.Right - 16, r.Top + (r.Height - 12) \ 2, 12, 12)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.Clear(SystemColors.Control)
            CalcRects(g)
            For Each kv In _rects
                Dim t = kv.Key
                Dim r = kv.Value
                Dim sel = t Is _selected
                Using b As New SolidBrush(If(sel, SystemColors.Window, If(t Is _hot, SystemColors.ControlLight, SystemColors.Control)))
                    g.FillRectangle(b, r)
                End Using
                g.DrawRectangle(SystemPens.ControlDark, r)
                Dim tx = r.Left + 6
                If t.Image IsNot Nothing Then
                    g.DrawImage(t.Image, New Rectangle(tx, r.Top + (r.Height - 16) \ 2, 16, 16))
                    tx += 20
                End If
                Dim f = If(sel AndAlso SelectedTabFont IsNot Nothing, SelectedTabFont, Font)
                TextRenderer.DrawText(g, t.Text, f, New Rectangle(tx, r.Top, r.Right - tx, r.Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                If ShowClose(t) Then
                    Dim cr = CloseRect(r)
                    Dim img = If(t Is _hot, TabCloseButtonHot, TabCloseButtonNormal)
                    If img IsNot Nothing Then
                        g.DrawImage(img, cr)
                    Else
                        g.DrawLine(SystemPens.ControlDarkDark, cr.Left + 2, cr.Top + 2, cr.Right - 2, cr.Bottom - 2)
                        g.DrawLine(SystemPens.ControlDarkDark, cr.Right - 2, cr.Top + 2, cr.Left + 2, cr.Bottom - 2)
                    End If
                End If
            Next
            If _more Then
                ControlPaint.DrawScrollButton(g, ScrollRect(False), ScrollButton.Left, If(_first > 0, ButtonState.Flat, ButtonState.Inactive Or ButtonState.Flat))
                ControlPaint.DrawScrollButton(g, ScrollRect(True), ScrollButton.Right, If(_first + _rects.Count < _tabs.Where(Function(t) t.Visible).Count, ButtonState.Flat, ButtonState.Inactive Or ButtonState.Flat))
            End If
            If CloseButtonVisible AndAlso _selected IsNot Nothing Then
                Dim cr = StripCloseRect()
                g.DrawLine(SystemPens.ControlDarkDark, cr.Left + 3, cr.Top + 3, cr.Right - 3, cr.Bottom - 3)
                g.DrawLine(SystemPens.ControlDarkDark, cr.Right - 3, cr.Top + 3, cr.Left + 3, cr.Bottom - 3)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim h = HitTest(e.X, e.Y)
            If h IsNot _hot Then
                _hot = h
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _hot = Nothing
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso _more AndAlso (ScrollRect(False).Contains(e.Location) OrElse ScrollRect(True).Contains(e.Location)) Then
                If ScrollRect(False).Contains(e.Location) Then
                    _first = Math.Max(0, _first - 1)
                ElseIf _first + _rects.Count < _tabs.Where(Function(t) t.Visible).Count Then
                    _first += 1
                End If
                Invalidate()
            ElseIf e.Button = MouseButtons.Left AndAlso CloseButtonVisible AndAlso _selected IsNot Nothing AndAlso StripCloseRect().Contains(e.Location) Then
                RaiseEvent TabItemClose(Me, New TabStripActionEventArgs(_selected))
            ElseIf e.Button = MouseButtons.Left Then
                Dim t = HitTest(e.X, e.Y)
                If t IsNot Nothing Then
                    Dim r = _rects.First(Function(kv) kv.Key Is t).Value
                    If ShowClose(t) AndAlso CloseRect(r).Contains(e.Location) Then
                        RaiseEvent TabItemClose(Me, New TabStripActionEventArgs(t))
                    Else
                        SelectedTab = t
                    End If
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub
    End Class

    ''' <summary>The panel of a tab control page.</summary>
    Public Class TabControlPanel
        Inherits Panel

        Public Sub New()
        End Sub

        Public Property TabItem As TabItem
        Public ReadOnly Property Style As New ItemStyle
        Public ReadOnly Property StyleMouseDown As New ItemStyle
        Public ReadOnly Property StyleMouseOver As New ItemStyle
    End Class

    ''' <summary>A tab control: a tab strip and the selected tab's panel.</summary>
    <ToolboxItem(False)> _
    Public Class TabControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As New TabStrip

        Public Event SelectedTabChanged As TabStrip.SelectedTabChangedEventHandler
        Public Event SelectedTabChanging As TabStrip.SelectedTabChangingEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            AddHandler _strip.SelectedTabChanging, Sub(s, e) RaiseEvent SelectedTabChanging(Me, e)
            AddHandler _strip.SelectedTabChanged, Sub(s, e)
                                                      ShowSelected()
                                                      RaiseEvent SelectedTabChanged(Me, e)
                                                  End Sub
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property TabStrip As TabStrip
            Get
                Return _strip
            End Get
        End Property

        Public ReadOnly Property Tabs As TabsCollection
            Get
                Return _strip.Tabs
            End Get
        End Property

        Public Property Style As eTabStripStyle
        Public Property TabLayoutType As eTabLayoutType
        Public Property ThemeAware As Boolean
        Public Property ShowFocusRectangle As Boolean
        Public Property Multiline As Boolean

        Public Property ColorScheme As ColorScheme
            Get
                Return _strip.ColorScheme
            End Get
            Set(value As ColorScheme)
                _strip.ColorScheme = value
            End Set
        End Property

        Public Property CanReorderTabs As Boolean
            Get
                Return _strip.CanReorderTabs
            End Get
            Set(value As Boolean)
                _strip.CanReorderTabs = value
            End Set
        End Property

        Public Property CloseButtonVisible As Boolean
            Get
                Return _strip.CloseButtonVisible
            End Get
            Set(value As Boolean)
                _strip.CloseButtonVisible = value
            End Set
        End Property

        Public Property CloseButtonPosition As eTabCloseButtonPosition
            Get
                Return _strip.CloseButtonPosition
            End Get
            Set(value As eTabCloseButtonPosition)
                _strip.CloseButtonPosition = value
            End Set
        End Property

        Public Property SelectedTabFont As Font
            Get
                Return _strip.SelectedTabFont
            End Get
            Set(value As Font)
                _strip.SelectedTabFont = value
            End Set
        End Property

        Public Property ImageList As ImageList
            Get
                Return _strip.ImageList
            End Get
            Set(value As ImageList)
                _strip.ImageList = value
            End Set
        End Property

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return _strip.TabAlignment
            End Get
            Set(value As eTabStripAlignment)
                _strip.TabAlignment = value
                PerformLayout()
            End Set
        End Property

        ' The strip's Visible is False while the form is hidden: the layout goes by what was set.
        Private _tabsVisible As Boolean = True

        Public Property TabsVisible As Boolean
            Get
                Return _tabsVisible
            End Get
            Set(value As Boolean)
                _tabsVisible = value
                _strip.Visible = value
                PerformLayout()
            End Set
        End Property

        Public Property SelectedTab As TabItem
            Get
                Return _strip.SelectedTab
            End Get
            Set(value As TabItem)
                _strip.SelectedTab = value
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return _strip.SelectedTabIndex
            End Get
            Set(value As Integer)
                _strip.SelectedTabIndex = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _strip.SelectedTabIndex
            End Get
            Set(value As Integer)
                _strip.SelectedTabIndex = value
            End Set
        End Property

        Public Property SelectedPanel As TabControlPanel
            Get
                Return If(SelectedTab Is Nothing, Nothing, TryCast(SelectedTab.AttachedControl, TabControlPanel))
            End Get
            Set(value As TabControlPanel)
                If value IsNot Nothing Then SelectedTab = value.TabItem
            End Set
        End Property

        Public Sub RecalcLayout()
            ShowSelected()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowSelected()
        End Sub

        Private Sub ShowSelected()
            If _strip.SelectedTab Is Nothing Then
                Dim first = Tabs.FirstOrDefault(Function(t) t.Visible)
                If first IsNot Nothing Then
                    _strip.SelectedTab = first
                    Return
                End If
            End If
            For Each t In Tabs
                If t.AttachedControl IsNot Nothing Then t.AttachedControl.Visible = t Is _strip.SelectedTab
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is TabControlPanel Then ShowSelected()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ShowSelected()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim r = ClientRectangle
            If _tabsVisible Then
                Dim h = Math.Max(_strip.Font.Height + 10, 24)
                ' Only Bottom is handled separately; every other alignment puts a horizontal strip
                ' at the top, unlike DotNetBar, which draws Left and Right tabs vertically along
                ' that edge.
                If TabAlignment = eTabStripAlignment.Bottom Then
                    _strip.SetBounds(0, r.Height - h, r.Width, h)
                    r = New Rectangle(0, 0, r.Width, Math.Max(0, r.Height - h))
                Else
                    _strip.SetBounds(0, 0, r.Width, h)
                    r = New Rectangle(0, h, r.Width, Math.Max(0, r.Height - h))
                End If
            End If
            For Each c As Control In Controls
                If TypeOf c Is TabControlPanel Then
                    c.Dock = DockStyle.None
                    c.Bounds = r
                End If
            Next
        End Sub
    End Class

End Namespace
