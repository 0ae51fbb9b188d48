' Replacement for the DevComponents DotNetBar library: labels and buttons, panels, splitter, item panel,
' navigation pane, wizard, tooltips, style manager and message box.

Imports System.Text.RegularExpressions

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' A label. Text may hold simple markup (b, i, u, br, p, a href, font); it is drawn without the tags
    ''' and a click on a link raises MarkupLinkClick.
    ''' </summary>
    Public Class LabelX
        Inherits Label

        Private Shared ReadOnly MarkupTag As New Regex("<\s*/?\s*(b|i|u|br|p|a|font|div|span|strong|em)\b[^>]*>", RegexOptions.IgnoreCase)
        Private ReadOnly _links As New List(Of KeyValuePair(Of Rectangle, String))

        Public Event MarkupLinkClick As MarkupLinkClickEventHandler

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Style, BackgroundStyle, TextLineAlignment and WordWrap are only stored in this stub.
        ''' Neither the base Label painting nor the markup path in OnPaint reads them, so they
        ''' change nothing on screen. DotNetBar's LabelX draws its background style and honours
        ''' these alignment and wrapping settings.
        ''' </summary>
        Public Property Style As eDotNetBarStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property TextLineAlignment As StringAlignment = StringAlignment.Center
        Public Property WordWrap As Boolean

        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                        Return StringAlignment.Center
                    Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                        Return StringAlignment.Far
                End Select
                Return StringAlignment.Near
            End Get
            Set(value As StringAlignment)
                Select Case value
                    Case StringAlignment.Center : TextAlign = ContentAlignment.MiddleCenter
                    Case StringAlignment.Far : TextAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleLeft
                End Select
            End Set
        End Property

        Private ReadOnly Property HasMarkup As Boolean
            Get
                Return Text IsNot Nothing AndAlso MarkupTag.IsMatch(Text)
            End Get
        End Property

        Private Class Run
            Public Text As String
            Public Bold, Italic, Underline As Boolean
            Public Href As String
            Public Color As Color = Color.Empty
            Public Break As Boolean
        End Class

        ''' <summary>Splits the markup into runs of text with their looks.</summary>
        Private Function Parse(markup As String) As List(Of Run)
            Dim runs As New List(Of Run)
            Dim bold = 0, ital = 0, und = 0
            Dim href As String = Nothing
            Dim colors As New Stack(Of Color)
            Dim pos = 0
            Dim addText = Sub(s As String)
                              If s = "" Then Return
                              s = Regex.Replace(s, "\s+", " ")
                              s = s.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&nbsp;", " ").Replace("&quot;", """").Replace("&amp;", "&")
                              runs.Add(New Run With {.Text = s, .Bold = bold > 0, .Italic = ital > 0, .Underline = und > 0 OrElse href IsNot Nothing, .Href = href, .Color = If(colors.Count > 0, colors.Peek, Color.Empty)})
                          End Sub
            For Each m As Match In MarkupTag.Matches(markup)
                addText(markup.Substring(pos, m.Index - pos))
                pos = m.Index + m.Length
                Dim tag = m.Groups(1).Value.ToLowerInvariant
                Dim closing = m.Value.Replace(" ", "").StartsWith("</")
                Select Case tag
                    Case "b", "strong" : bold += If(closing, -1, 1)
                    Case "i", "em" : ital += If(closing, -1, 1)
                    Case "u" : und += If(closing, -1, 1)
                    Case "br" : If Not closing Then runs.Add(New Run With {.Break = True})
                    Case "p", "div"
                        If runs.Count > 0 AndAlso Not runs(runs.Count - 1).Break Then runs.Add(New Run With {.Break = True})
                    Case "a"
                        If closing Then
                            href = Nothing
                        Else
                            Dim h = Regex.Match(m.Value, "href\s*=\s*[""']?([^""'>\s]*)", RegexOptions.IgnoreCase)
                            href = If(h.Success, h.Groups(1).Value, "")
                        End If
                    Case "font"
                        If closing Then
                            If colors.Count > 0 Then colors.Pop()
                        Else
                            Dim c = Regex.Match(m.Value, "color\s*=\s*[""']?([^""'>\s]*)", RegexOptions.IgnoreCase)
                            Dim col = ForeColor
                            If c.Success Then
                                Try
                                    col = ColorTranslator.FromHtml(c.Groups(1).Value)
                                Catch
                                End Try
                            End If
                            colors.Push(col)
                        End If
                End Select
            Next
            addText(markup.Substring(pos))
            Return runs
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not HasMarkup Then
                MyBase.OnPaint(e)
                Return
            End If
            _links.Clear()
            Dim g = e.Graphics
            Dim x = Padding.Left, y = Padding.Top
            Dim lineH = Font.Height
            Dim maxW = Math.Max(10, ClientSize.Width - Padding.Horizontal)
            Dim flags = TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix
            For Each r In Parse(Text)
                If r.Break Then
                    x = Padding.Left : y += lineH
                    Continue For
                End If
                Dim st = FontStyle.Regular
                If r.Bold Then st = st Or FontStyle.Bold
                If r.Italic Then st = st Or FontStyle.Italic
                If r.Underline Then st = st Or FontStyle.Underline
                Using f As New Font(Font, st)
                    Dim col = If(r.Href IsNot Nothing, Color.Blue, If(r.Color.IsEmpty, ForeColor, r.Color))
                    Dim big As New Size(Integer.MaxValue, Integer.MaxValue)
                    Dim spaceW = TextRenderer.MeasureText(g, "x x", f, big, flags).Width - TextRenderer.MeasureText(g, "xx", f, big, flags).Width
                    Dim words = r.Text.Split(" "c)
                    For k = 0 To words.Length - 1
                        If k > 0 Then x += spaceW
                        Dim word = words(k)
                        If word = "" Then Continue For
                        Dim sz = TextRenderer.MeasureText(g, word, f, big, flags)
                        ' Marked-up text in this stub always wraps at the client width and always
                        ' starts at the top padding, whatever WordWrap and TextLineAlignment hold.
                        ' DotNetBar's LabelX lets WordWrap keep a label on one line and places its
                        ' text vertically by TextLineAlignment.
                        If x + sz.Width > maxW AndAlso x > Padding.Left Then
                            x = Padding.Left : y += lineH
                        End If
                        TextRenderer.DrawText(g, word, f, New Point(x, y), col, flags)
                        If r.Href IsNot Nothing Then _links.Add(New KeyValuePair(Of Rectangle, String)(New Rectangle(x, y, sz.Width, sz.Height), r.Href))
                        x += sz.Width
                    Next
                End Using
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _links.Count > 0 Then Cursor = If(_links.Any(Function(l) l.Key.Contains(e.Location)), Cursors.Hand, Cursors.Default)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            For Each l In _links
                If l.Key.Contains(e.Location) Then
                    RaiseEvent MarkupLinkClick(Me, New MarkupLinkClickEventArgs("", l.Value))
                    Exit For
                End If
            Next
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A button; with sub items a click opens them as a menu.</summary>
    Public Class ButtonX
        Inherits Button

        Private _subItems As SubItemsCollection

        Public Sub New()
        End Sub

        ''' <summary>
        ''' In this stub ColorTable, Style, Shape and Tooltip are only stored, and Checked has no
        ''' look of its own. The button draws as a plain WinForms Button, with no colour table,
        ''' rounded shape, hover tooltip or pressed look for Checked. DotNetBar's ButtonX draws all
        ''' of these.
        ''' </summary>
        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
        Public Property ShowSubItems As Boolean = True
        Public Property Shape As RoundRectangleShapeDescriptor
        Public Property Tooltip As String = ""
        Public Property AutoCheckOnClick As Boolean
        Public Property Checked As Boolean

        Public Property TextAlignment As eButtonTextAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.MiddleLeft : Return eButtonTextAlignment.Left
                    Case ContentAlignment.MiddleRight : Return eButtonTextAlignment.Right
                End Select
                Return eButtonTextAlignment.Center
            End Get
            Set(value As eButtonTextAlignment)
                Select Case value
                    Case eButtonTextAlignment.Left : TextAlign = ContentAlignment.MiddleLeft
                    Case eButtonTextAlignment.Right : TextAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleCenter
                End Select
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                If _subItems Is Nothing Then _subItems = New SubItemsCollection(Me)
                Return _subItems
            End Get
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick(e)
            If ShowSubItems AndAlso _subItems IsNot Nothing AndAlso _subItems.Count > 0 Then
                Dim menu As New ContextMenuStrip
                For Each t In BaseItem.BuildToolItems(_subItems, True)
                    menu.Items.Add(t)
                Next
                menu.Show(Me, New Point(0, Height))
            End If
        End Sub
    End Class

    ''' <summary>A panel with a look; shows its text when it has no child controls.</summary>
    Public Class PanelEx
        Inherits Panel

        Public Sub New()
        End Sub

        ''' <summary>
        ''' CanvasColor, ColorSchemeStyle, ThemeAware, StyleMouseDown and StyleMouseOver are only
        ''' stored in this stub. Of Style, OnPaint reads just Alignment and MarginLeft. DotNetBar's
        ''' PanelEx paints its background, gradient and border from these style objects and changes
        ''' its look on hover and press.
        ''' </summary>
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property ThemeAware As Boolean
        Public ReadOnly Property Style As New ItemStyle
        Public ReadOnly Property StyleMouseDown As New ItemStyle
        Public ReadOnly Property StyleMouseOver As New ItemStyle

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)> _
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not String.IsNullOrEmpty(Text) Then
                Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak Or TextFormatFlags.Left
                If Style.Alignment = StringAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
                TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(Style.MarginLeft + 2, 0, Width - Style.MarginLeft - 4, Height), ForeColor, flags)
            End If
        End Sub
    End Class

    ''' <summary>A panel with a title bar; clicking the title's button collapses or expands it.</summary>
    Public Class ExpandablePanel
        Inherits Panel

        Private ReadOnly _title As New Label
        Private _expanded As Boolean = True
        Private _fullHeight As Integer


        Public Sub New()
            _title.Dock = DockStyle.Top
            _title.Height = 26
            _title.TextAlign = ContentAlignment.MiddleLeft
            _title.BackColor = SystemColors.ControlDark
            _title.ForeColor = SystemColors.ControlLightLight
            ' In this stub the title is a plain label with no expand button drawn, and a click
            ' anywhere on it toggles the panel. TitleStyle and the other style objects are never
            ' applied to it. DotNetBar's ExpandablePanel draws a styled title bar and collapses
            ' from its expand button.
            AddHandler _title.Click, Sub(s, e)
                                         If ExpandButtonVisible Then Expanded = Not Expanded
                                     End Sub
            Controls.Add(_title)
        End Sub

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property ExpandButtonVisible As Boolean = True
        Public ReadOnly Property Style As New ItemStyle
        Public ReadOnly Property StyleMouseDown As New ItemStyle
        Public ReadOnly Property StyleMouseOver As New ItemStyle
        Public ReadOnly Property TitleStyle As New ItemStyle

        Public Property TitleText As String
            Get
                Return _title.Text
            End Get
            Set(value As String)
                _title.Text = value
            End Set
        End Property

        Public Property TitleHeight As Integer
            Get
                Return _title.Height
            End Get
            Set(value As Integer)
                _title.Height = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                _expanded = value
                If value Then
                    Height = Math.Max(_fullHeight, _title.Height)
                Else
                    _fullHeight = Height
                    Height = _title.Height
                End If
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot _title Then _title.SendToBack()
        End Sub
    End Class

    ''' <summary>A splitter that can also collapse the control it sizes.</summary>
    Public Class ExpandableSplitter
        Inherits Splitter

        Private _expanded As Boolean = True
        Private _size As Integer

        Public Sub New()
        End Sub

        Public Property ExpandableControl As Control
        ''' <summary>
        ''' All of these colour and scheme-part properties are only stored in this stub; the
        ''' splitter draws as a plain WinForms Splitter, with no grip or expand arrow. Toggling is
        ''' by double click (OnDoubleClick) instead. DotNetBar's ExpandableSplitter paints its grip
        ''' and expand button in these normal and hot colours.
        ''' </summary>
        Public Property Style As eSplitterStyle
        Public Property BackColor2 As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property ExpandFillColor As Color
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColor As Color
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColor As Color
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColor As Color
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotExpandFillColor As Color
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColor As Color
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColor As Color
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColor As Color
        Public Property HotGripLightColorSchemePart As eColorSchemePart

        ''' <summary>False hides the expandable control; True shows it again at its former size.</summary>
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                _expanded = value
                If ExpandableControl IsNot Nothing Then ExpandableControl.Visible = value
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            Expanded = Not Expanded
        End Sub
    End Class

    ''' <summary>
    ''' A panel that lists its items in rows, as DotNetBar's item panel does: in the vertical layout
    ''' each item, and each item of a vertical container, takes a row of its own; the items of a
    ''' horizontal container share a row. Controls placed on the panel itself lie above the rows.
    ''' </summary>
    <ToolboxItem(False)> _
    Public Class ItemPanel
        Inherits Control
        Implements IItemHost

        Private ReadOnly _items As SubItemsCollection
        Private ReadOnly _body As New Panel
        Private ReadOnly _tips As New ToolTip
        Private ReadOnly _rows As New List(Of List(Of KeyValuePair(Of BaseItem, Control)))
        Private ReadOnly _views As New Dictionary(Of ToolStripItem, ItemView)
        Private ReadOnly _captions As New Dictionary(Of BaseItem, Label)
        Private ReadOnly _sizes As New Dictionary(Of Control, Size)

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _items = New SubItemsCollection(Me)
            _body.Dock = DockStyle.Fill
            _body.AutoScroll = True
            AddHandler _body.MouseClick, Sub(s, e) OnMouseClick(e)
            AddHandler _body.Resize, Sub(s, e) ArrangeRows()
            Controls.Add(_body)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _items
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot _body Then _body.SendToBack()
        End Sub

        Public Property LayoutOrientation As eOrientation = eOrientation.Vertical
        ''' <summary>
        ''' In this stub AutoScroll, LicenseKey and ContainerControlProcessDialogKey are only
        ''' stored; the inner body panel always scrolls, whatever AutoScroll holds. Of
        ''' BackgroundStyle, RebuildItems applies only BackColor. DotNetBar's ItemPanel draws its
        ''' whole background style.
        ''' </summary>
        Public Property AutoScroll As Boolean
        Public Property LicenseKey As String = ""
        Public Property ContainerControlProcessDialogKey As Boolean
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        ''' <summary>The item at a point of the panel, or Nothing.</summary>
        Public Function HitTest(x As Integer, y As Integer) As BaseItem
            Dim p = _body.PointToClient(PointToScreen(New Point(x, y)))
            For Each row In _rows
                For Each c In row
                    If c.Value.Visible AndAlso c.Value.Bounds.Contains(p) Then Return c.Key
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The checked buttons of the panel.</summary>
        Public Function SelectedItems() As List(Of BaseItem)
            Return _items.Where(Function(i) TypeOf i Is ButtonItem AndAlso DirectCast(i, ButtonItem).Checked).ToList()
        End Function

        Public Sub RecalcLayout()
            RebuildItems()
        End Sub

        Friend Sub RebuildItems() Implements IItemHost.RebuildItems
            If Not BackgroundStyle.BackColor.IsEmpty Then _body.BackColor = BackgroundStyle.BackColor
            Dim rows As New List(Of List(Of BaseItem))
            If LayoutOrientation = eOrientation.Vertical Then
                AddRows(_items, rows)
            Else
                Dim row As New List(Of BaseItem)
                AddLeaves(_items, row)
                rows.Add(row)
            End If
            Dim used As New HashSet(Of Control)
            _rows.Clear()
            For Each r In rows
                Dim cells As New List(Of KeyValuePair(Of BaseItem, Control))
                For Each i In r
                    Dim t = i.GetToolItem(False)
                    If t Is Nothing Then Continue For
                    Dim tb = TryCast(i, TextBoxItem)
                    If tb IsNot Nothing AndAlso tb.AlwaysShowCaption AndAlso tb.Caption <> "" Then
                        Dim cap As Label = Nothing
                        If Not _captions.TryGetValue(i, cap) Then
                            cap = New Label With {.AutoSize = True, .BackColor = Color.Transparent}
                            _captions(i) = cap
                        End If
                        cap.Text = tb.Caption
                        cells.Add(New KeyValuePair(Of BaseItem, Control)(i, cap))
                    End If
                    Dim ctl As Control
                    Dim h = TryCast(t, ToolStripControlHost)
                    If h IsNot Nothing Then
                        ctl = h.Control
                        If Not ctl.Visible AndAlso i.Visible Then ctl.Visible = True
                        ' Out of a tool strip a text box or list draws its own frame.
                        If TypeOf ctl Is TextBoxBase Then DirectCast(ctl, TextBoxBase).BorderStyle = BorderStyle.FixedSingle
                        If TypeOf ctl Is ComboBox Then DirectCast(ctl, ComboBox).FlatStyle = FlatStyle.Standard
                        If Not _sizes.ContainsKey(ctl) Then
                            _sizes(ctl) = ctl.Size
                            ' A hosted control (a check box) passes its clicks on to the panel, as an item view
                            ' does; Mono's check box gives no click for the right button, so its mouse-up is taken.
                            AddHandler ctl.MouseUp, Sub(s, e)
                                                        Dim c = DirectCast(s, Control)
                                                        If Not c.ClientRectangle.Contains(e.Location) Then Return
                                                        Dim p = PointToClient(c.PointToScreen(e.Location))
                                                        OnMouseClick(New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta))
                                                    End Sub
                        End If
                    Else
                        Dim v As ItemView = Nothing
                        If Not _views.TryGetValue(t, v) Then
                            v = New ItemView(Me, i, t)
                            _views(t) = v
                        End If
                        ctl = v
                    End If
                    cells.Add(New KeyValuePair(Of BaseItem, Control)(i, ctl))
                Next
                If cells.Count > 0 Then _rows.Add(cells)
            Next
            For Each row In _rows
                For Each c In row
                    used.Add(c.Value)
                    If c.Value.Parent IsNot _body Then _body.Controls.Add(c.Value)
                    Dim tip = c.Key.Tooltip
                    If tip = "" AndAlso TypeOf c.Value Is ItemView Then tip = DirectCast(c.Value, ItemView).Tool.ToolTipText
                    _tips.SetToolTip(c.Value, tip)
                Next
            Next
            For Each c In _body.Controls.Cast(Of Control).ToArray()
                If Not used.Contains(c) Then _body.Controls.Remove(c)
            Next
            ArrangeRows()
        End Sub

        ''' <summary>The rows of a vertical list: a vertical container gives a row per item, any other item one row.</summary>
        Private Shared Sub AddRows(items As IEnumerable(Of BaseItem), rows As List(Of List(Of BaseItem)))
            For Each i In items
                If i Is Nothing Then Continue For
                Dim c = TryCast(i, ItemContainer)
                If c IsNot Nothing AndAlso c.LayoutOrientation = eOrientation.Vertical Then
                    If c.Visible Then AddRows(c.SubItems, rows)
                Else
                    Dim row As New List(Of BaseItem)
                    AddLeaves({i}, row)
                    If row.Count > 0 Then rows.Add(row)
                End If
            Next
        End Sub

        Private Shared Sub AddLeaves(items As IEnumerable(Of BaseItem), row As List(Of BaseItem))
            For Each i In items
                If i Is Nothing Then Continue For
                Dim c = TryCast(i, ItemContainer)
                If c Is Nothing Then
                    row.Add(i)
                ElseIf c.Visible Then
                    AddLeaves(c.SubItems, row)
                End If
            Next
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ArrangeRows()
        End Sub

        ''' <summary>Shown, the panel takes up what its items got after they were added (captions, texts).</summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then RebuildItems()
        End Sub

        ''' <summary>Places the rows top down; a row wider than the panel goes on in the next line.</summary>
        Friend Sub ArrangeRows()
            ' The width leaves room for a vertical scroll bar, so that none is needed across.
            Dim w = _body.Width - SystemInformation.VerticalScrollBarWidth
            Dim y = 3 + _body.AutoScrollPosition.Y
            Dim x0 = 4 + _body.AutoScrollPosition.X
            For Each row In _rows
                Dim cells = row.Where(Function(c) c.Key.Visible).ToList()
                For Each c In row
                    c.Value.Visible = c.Key.Visible
                Next
                Dim line As New List(Of KeyValuePair(Of Control, Size))
                Dim x = x0
                For Each c In cells
                    Dim sz = CellSize(c.Key, c.Value, w, cells.Count = 1)
                    If line.Count > 0 AndAlso x + sz.Width > w - 4 Then
                        y = PlaceLine(line, x0, y)
                        x = x0
                    End If
                    line.Add(New KeyValuePair(Of Control, Size)(c.Value, sz))
                    x += sz.Width + 6
                Next
                If line.Count > 0 Then y = PlaceLine(line, x0, y)
            Next
        End Sub

        Private Shared Function PlaceLine(line As List(Of KeyValuePair(Of Control, Size)), x As Integer, y As Integer) As Integer
            Dim h = line.Max(Function(c) c.Value.Height)
            For Each c In line
                c.Key.SetBounds(x, y + (h - c.Value.Height) \ 2, c.Value.Width, c.Value.Height)
                x += c.Value.Width + 6
            Next
            line.Clear()
            Return y + h + 3
        End Function

        Private Function CellSize(i As BaseItem, c As Control, width As Integer, alone As Boolean) As Size
            Dim full = Math.Max(20, width - 8)
            Dim v = TryCast(c, ItemView)
            If v IsNot Nothing Then
                Dim p = v.GetPreferredSize(Size.Empty)
                If alone AndAlso v.Stretches Then Return New Size(full, p.Height)
                Return New Size(Math.Min(p.Width, full), p.Height)
            End If
            If TypeOf c Is CheckBox OrElse TypeOf c Is RadioButton OrElse TypeOf c Is Label Then Return c.GetPreferredSize(Size.Empty)
            If TypeOf c Is TextBoxBase OrElse TypeOf c Is ComboBox Then
                Dim t = i._tool
                Return New Size(If(t IsNot Nothing AndAlso t.Width > 20, t.Width, 120), c.PreferredSize.Height)
            End If
            Dim natural As Size = c.Size
            _sizes.TryGetValue(c, natural)
            Return New Size(Math.Min(natural.Width, full), natural.Height)
        End Function

        ''' <summary>Shows a label or button item of the panel.</summary>
        Private Class ItemView
            Inherits Control

            Private ReadOnly _panel As ItemPanel
            Friend ReadOnly Item As BaseItem
            Friend ReadOnly Tool As ToolStripItem
            Private _hot As Boolean

            Friend Sub New(panel As ItemPanel, item As BaseItem, tool As ToolStripItem)
                SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
                _panel = panel
                Me.Item = item
                Me.Tool = tool
                BackColor = Color.Transparent
                Dim redraw As EventHandler = Sub(s, e) Invalidate()
                AddHandler tool.TextChanged, Sub(s, e) _panel.ArrangeRows()
                AddHandler tool.EnabledChanged, redraw
                AddHandler tool.VisibleChanged, Sub(s, e) _panel.ArrangeRows()
                Dim b = TryCast(tool, ToolStripButton)
                If b IsNot Nothing Then AddHandler b.CheckedChanged, redraw
                If IsButton Then Cursor = Cursors.Hand
            End Sub

            Private ReadOnly Property IsButton As Boolean
                Get
                    Return TypeOf Tool Is ToolStripButton OrElse TypeOf Tool Is ToolStripDropDownItem
                End Get
            End Property

            ''' <summary>Section labels with a back color or centred text, and buttons alone in a row, span the row.</summary>
            Friend ReadOnly Property Stretches As Boolean
                Get
                    Dim l = TryCast(Item, LabelItem)
                    If l IsNot Nothing Then Return Not l.BackColor.IsEmpty OrElse l.TextAlignment = StringAlignment.Center
                    Return IsButton
                End Get
            End Property

            Private ReadOnly Property ShownText As String
                Get
                    If Tool.DisplayStyle = ToolStripItemDisplayStyle.Image AndAlso Tool.Image IsNot Nothing Then Return ""
                    Return If(Tool.Text, "")
                End Get
            End Property

            Private ReadOnly Property ShownImage As Image
                Get
                    If Tool.DisplayStyle = ToolStripItemDisplayStyle.Text Then Return Nothing
                    Return Tool.Image
                End Get
            End Property

            Private _bold As Font

            ''' <summary>A label's own font, else the panel's font (bold for a bold button).</summary>
            Private Function TextFont() As Font
                Dim l = TryCast(Item, LabelItem)
                If l IsNot Nothing AndAlso l.Font IsNot Nothing Then Return l.Font
                Dim bi = TryCast(Item, ButtonItem)
                If bi Is Nothing OrElse Not bi.FontBold Then Return _panel.Font
                If _bold Is Nothing OrElse Not _bold.FontFamily.Equals(_panel.Font.FontFamily) Then _bold = New Font(_panel.Font, FontStyle.Bold)
                Return _bold
            End Function

            Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
                Dim l = TryCast(Item, LabelItem)
                Dim pad = If(l IsNot Nothing, New Padding(l.PaddingLeft + 2, l.PaddingTop + 2, l.PaddingRight + 2, l.PaddingBottom + 2), New Padding(8, 4, 8, 4))
                Dim f = TextFont()
                Dim sz = TextRenderer.MeasureText(ShownText.Replace("&&", "&"), f)
                If ShownText = "" Then sz = New Size(0, f.Height)
                Dim img = ShownImage
                If img IsNot Nothing Then sz = New Size(sz.Width + Math.Min(img.Width, 32) + If(ShownText = "", 0, 4), Math.Max(sz.Height, Math.Min(img.Height, 32)))
                Return New Size(sz.Width + pad.Horizontal, sz.Height + pad.Vertical)
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim g = e.Graphics
                Dim r = ClientRectangle
                Dim l = TryCast(Item, LabelItem)
                Dim b = TryCast(Tool, ToolStripButton)
                If l IsNot Nothing AndAlso Not l.BackColor.IsEmpty Then
                    Using br As New SolidBrush(l.BackColor)
                        g.FillRectangle(br, r)
                    End Using
                End If
                If IsButton AndAlso Tool.Enabled AndAlso (_hot OrElse (b IsNot Nothing AndAlso b.Checked)) Then
                    Using br As New SolidBrush(If(b IsNot Nothing AndAlso b.Checked, Color.FromArgb(255, 213, 141), Color.FromArgb(255, 231, 162)))
                        g.FillRectangle(br, r)
                    End Using
                    g.DrawRectangle(Pens.DarkGoldenrod, r.X, r.Y, r.Width - 1, r.Height - 1)
                End If
                If l IsNot Nothing AndAlso l.BorderType <> eBorderType.None AndAlso (l.BorderSide And eBorderSide.Bottom) = eBorderSide.Bottom Then
                    Using p As New Pen(If(l.SingleLineColor.IsEmpty, SystemColors.ControlDark, l.SingleLineColor))
                        g.DrawLine(p, 0, r.Bottom - 1, r.Right, r.Bottom - 1)
                    End Using
                End If
                Dim x = If(l IsNot Nothing, l.PaddingLeft + 2, 8)
                Dim img = ShownImage
                If img IsNot Nothing Then
                    Dim iw = Math.Min(img.Width, 32), ih = Math.Min(img.Height, 32)
                    g.DrawImage(img, New Rectangle(x, (r.Height - ih) \ 2, iw, ih))
                    x += iw + 4
                End If
                Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
                If l IsNot Nothing AndAlso l.TextAlignment = StringAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
                Dim col = If(Tool.Enabled, Tool.ForeColor, SystemColors.GrayText)
                TextRenderer.DrawText(g, ShownText, TextFont(), New Rectangle(x, 0, Math.Max(0, r.Width - x - 2), r.Height), col, flags)
            End Sub

            Protected Overrides Sub OnMouseEnter(e As EventArgs)
                MyBase.OnMouseEnter(e)
                _hot = True
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseLeave(e As EventArgs)
                MyBase.OnMouseLeave(e)
                _hot = False
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
                MyBase.OnMouseClick(e)
                If IsButton AndAlso Tool.Enabled AndAlso e.Button = MouseButtons.Left Then
                    Dim d = TryCast(Tool, ToolStripDropDownItem)
                    If d IsNot Nothing AndAlso d.HasDropDownItems AndAlso TypeOf Tool IsNot ToolStripSplitButton Then
                        d.DropDown.Show(Me, New Point(0, Height))
                    Else
                        Dim bi = TryCast(Item, ButtonItem)
                        If bi IsNot Nothing AndAlso bi.OptionGroup <> "" Then bi.Checked = True
                        Item.RaiseClick()
                    End If
                End If
                Dim p = _panel.PointToClient(PointToScreen(e.Location))
                _panel.OnMouseClick(New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta))
            End Sub
        End Class
    End Class

    ''' <summary>The holder of the navigation buttons of a navigation pane.</summary>
    Public Class NavigationBarContainer
        Inherits ItemContainer

        Friend Overrides Sub OnSubItemsChanged()
            RebuildHost()
        End Sub
    End Class

    ''' <summary>The button row of a navigation pane.</summary>
    <ToolboxItem(False)> _
    Public Class NavigationBar
        Inherits Control
        Implements IItemHost

        Private ReadOnly _container As New NavigationBarContainer
        Private ReadOnly _strip As New ToolStrip

        ''' <summary>The strip shows its items in the control's font.</summary>
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            _strip.Font = Font
        End Sub
        Friend Owner As NavigationPane

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _container._host = Me
            _strip.GripStyle = ToolStripGripStyle.Hidden
            _strip.Font = Font
            _strip.Dock = DockStyle.Fill
            _strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            Controls.Add(_strip)
        End Sub

        ''' <summary>
        ''' SummaryLineVisible is only stored in this stub. No summary line is drawn, unlike
        ''' DotNetBar's navigation bar.
        ''' </summary>
        Public Property SummaryLineVisible As Boolean

        Public ReadOnly Property ItemsContainer As NavigationBarContainer
            Get
                Return _container
            End Get
        End Property

        Friend Sub RebuildItems() Implements IItemHost.RebuildItems
            _strip.Items.Clear()
            For Each t In BaseItem.BuildToolItems(_container.SubItems, False)
                t.ImageAlign = ContentAlignment.MiddleLeft
                t.TextAlign = ContentAlignment.MiddleLeft
                _strip.Items.Add(t)
            Next
            Height = Math.Max(24, _strip.PreferredSize.Height + 2)
            If Owner IsNot Nothing Then Owner.OnItemsRebuilt()
        End Sub
    End Class

    ''' <summary>The panel shown by a navigation pane while its button (ParentItem) is checked.</summary>
    Public Class NavigationPanePanel
        Inherits PanelEx

        Public Sub New()
        End Sub

        Public Property ParentItem As BaseItem
        Public Property AntiAlias As Boolean
    End Class

    ''' <summary>A pane with a title, buttons at the bottom and one panel per button.</summary>
    <ToolboxItem(False)> _
    Public Class NavigationPane
        Inherits Control

        Private ReadOnly _bar As New NavigationBar
        Private ReadOnly _title As New PanelEx
        Private ReadOnly _hooked As New HashSet(Of BaseItem)
        Private _selected As NavigationPanePanel

        Public Event PanelChanging As PanelChangingEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _bar.Owner = Me
            _bar.Dock = DockStyle.Bottom
            _title.Dock = DockStyle.Top
            _title.Height = 24
            Controls.Add(_bar)
            Controls.Add(_title)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _bar.ItemsContainer.SubItems
            End Get
        End Property

        Public ReadOnly Property NavigationBar As NavigationBar
            Get
                Return _bar
            End Get
        End Property

        Public ReadOnly Property TitlePanel As PanelEx
            Get
                Return _title
            End Get
        End Property

        Public Property Style As eDotNetBarStyle
        ''' <summary>
        ''' These settings are only stored in this stub. NavigationBarHeight does not size the
        ''' button area, since NavigationBar.RebuildItems sets the height from the strip's preferred
        ''' size. CanCollapse and the Configure flags have no effect, because no collapse control or
        ''' configure menu exists here. In DotNetBar's NavigationPane they set the button area
        ''' height and show those controls.
        ''' </summary>
        Public Property CanCollapse As Boolean
        Public Property ConfigureAddRemoveVisible As Boolean
        Public Property ConfigureItemVisible As Boolean
        Public Property ConfigureNavOptionsVisible As Boolean
        Public Property ConfigureShowHideVisible As Boolean
        Public Property ItemPaddingTop As Integer
        Public Property ItemPaddingBottom As Integer
        Public Property NavigationBarHeight As Integer

        Public Property SelectedPanel As NavigationPanePanel
            Get
                Return _selected
            End Get
            Set(value As NavigationPanePanel)
                If value Is _selected Then Return
                Dim e As New PanelChangingEventArgs(_selected, value)
                RaiseEvent PanelChanging(Me, e)
                If e.Cancel Then Return
                _selected = value
                ShowSelected()
            End Set
        End Property

        Public Sub RecalcLayout()
            _bar.RebuildItems()
        End Sub

        Friend Sub OnItemsRebuilt()
            For Each i In Items
                If _hooked.Add(i) Then AddHandler i.Click, AddressOf ButtonClick
            Next
            If _selected Is Nothing OrElse _selected.ParentItem Is Nothing OrElse Not Items.Contains(_selected.ParentItem) Then
                Dim first = Items.FirstOrDefault(Function(i) i.Visible)
                If first IsNot Nothing Then
                    Dim b = TryCast(first, ButtonItem)
                    If b IsNot Nothing Then b.Checked = True
                    _selected = PanelOf(first)
                End If
            End If
            ShowSelected()
        End Sub

        Friend Sub SelectPanelOf(item As BaseItem)
            Dim p = PanelOf(item)
            If p IsNot Nothing Then SelectedPanel = p
        End Sub

        Private Sub ButtonClick(sender As Object, e As EventArgs)
            Dim b = TryCast(sender, ButtonItem)
            Dim p = PanelOf(b)
            If p Is Nothing Then Return
            SelectedPanel = p
            If _selected Is p AndAlso b IsNot Nothing Then b.Checked = True
        End Sub

        Private Function PanelOf(item As BaseItem) As NavigationPanePanel
            For Each c As Control In Controls
                Dim p = TryCast(c, NavigationPanePanel)
                If p IsNot Nothing AndAlso p.ParentItem Is item Then Return p
            Next
            Return Nothing
        End Function

        Private Sub ShowSelected()
            For Each c As Control In Controls
                Dim p = TryCast(c, NavigationPanePanel)
                If p IsNot Nothing Then p.Visible = p Is _selected
            Next
            If _selected IsNot Nothing Then
                _selected.BringToFront()
                If _selected.ParentItem IsNot Nothing Then _title.Text = _selected.ParentItem.Text
            End If
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is NavigationPanePanel Then
                e.Control.Visible = e.Control Is _selected
                e.Control.BringToFront()
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _bar.RebuildItems()
        End Sub
    End Class

    ''' <summary>The dialog that chooses which buttons of a navigation pane are shown.</summary>
    Public Class NavPaneOptions
        Inherits Form

        Private ReadOnly _list As New CheckedListBox
        Private ReadOnly _ok As New Button
        Private ReadOnly _cancel As New Button

        Public Sub New()
            Text = "Navigation Pane Options"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(300, 260)
            _list.SetBounds(10, 10, 280, 200)
            _list.CheckOnClick = True
            _ok.Text = "OK"
            _ok.SetBounds(134, 222, 75, 25)
            _ok.DialogResult = DialogResult.OK
            _cancel.Text = "Cancel"
            _cancel.SetBounds(215, 222, 75, 25)
            _cancel.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {_list, _ok, _cancel})
            AcceptButton = _ok
            CancelButton = _cancel
            AddHandler _ok.Click, Sub(s, e) Apply()
        End Sub

        ''' <summary>The button holder whose buttons the dialog shows and hides.</summary>
        Public Property NavBarContainer As NavigationBarContainer

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If NavBarContainer Is Nothing Then Return
            For Each i In NavBarContainer.SubItems
                _list.Items.Add(i, i.Visible)
            Next
        End Sub

        Private Sub Apply()
            For n = 0 To _list.Items.Count - 1
                DirectCast(_list.Items(n), BaseItem).Visible = _list.GetItemChecked(n)
            Next
        End Sub
    End Class

    ''' <summary>One page of a wizard.</summary>
    Public Class WizardPage
        Inherits Panel

        Public Event NextButtonClick As CancelEventHandler
        Public Event FinishButtonClick As CancelEventHandler
        Public Event CancelButtonClick As CancelEventHandler

        Private _next As eWizardButtonState
        Private _finish As eWizardButtonState
        Private _nextVisible As eWizardButtonState

        Public Sub New()
        End Sub

        Public Property PageTitle As String = ""
        Public Property PageDescription As String = ""
        Public Property InteriorPage As Boolean = True
        Public Property AntiAlias As Boolean
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle

        Public Property NextButtonEnabled As eWizardButtonState
            Get
                Return _next
            End Get
            Set(value As eWizardButtonState)
                _next = value
                Changed()
            End Set
        End Property

        Public Property FinishButtonEnabled As eWizardButtonState
            Get
                Return _finish
            End Get
            Set(value As eWizardButtonState)
                _finish = value
                Changed()
            End Set
        End Property

        Public Property NextButtonVisible As eWizardButtonState
            Get
                Return _nextVisible
            End Get
            Set(value As eWizardButtonState)
                _nextVisible = value
                Changed()
            End Set
        End Property

        Private Sub Changed()
            Dim w = TryCast(Parent, Wizard)
            If w IsNot Nothing Then w.UpdateButtons()
        End Sub

        Friend Sub OnNext(e As CancelEventArgs)
            RaiseEvent NextButtonClick(Me, e)
        End Sub

        Friend Sub OnFinish(e As CancelEventArgs)
            RaiseEvent FinishButtonClick(Me, e)
        End Sub

        Friend Sub OnCancel(e As CancelEventArgs)
            RaiseEvent CancelButtonClick(Me, e)
        End Sub

   End Class

    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

        Private ReadOnly _owner As Wizard

        Friend Sub New(owner As Wizard)
            _owner = owner
        End Sub

        Public Sub AddRange(pages As WizardPage())
            For Each p In pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As WizardPage)
            MyBase.InsertItem(index, item)
            If item.Parent IsNot _owner Then _owner.Controls.Add(item)
            _owner.ShowPage()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim p = Me(index)
            MyBase.RemoveItem(index)
            _owner.Controls.Remove(p)
            _owner.ShowPage()
        End Sub
    End Class

    ''' <summary>A wizard: a header with the page title, the selected page, and Back, Next, Finish, Cancel buttons.</summary>
    <ToolboxItem(False)> _
    Public Class Wizard
        Inherits Control

        Private ReadOnly _pages As WizardPageCollection
        Private ReadOnly _header As New Panel
        Private ReadOnly _caption As New Label
        Private ReadOnly _description As New Label
        Private ReadOnly _image As New PictureBox
        Private ReadOnly _footer As New Panel
        Private ReadOnly _backButton As New Button
        Private ReadOnly _nextButton As New Button
        Private ReadOnly _finishButton As New Button
        Private ReadOnly _cancelButton As New Button
        Private ReadOnly _helpButton As New Button
        Private _selected As WizardPage

        Public Event FinishButtonClick As CancelEventHandler
        Public Event CancelButtonClick As CancelEventHandler
        Public Event NextButtonClick As CancelEventHandler
        Public Event WizardPageChanging As WizardCancelPageChangeEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _pages = New WizardPageCollection(Me)
            _header.BackColor = Color.White
            _caption.Font = New Font(Font, FontStyle.Bold)
            _caption.AutoSize = False
            _description.AutoSize = False
            _image.SizeMode = PictureBoxSizeMode.Zoom
            _header.Controls.AddRange(New Control() {_caption, _description, _image})
            _backButton.Text = "< Back"
            _nextButton.Text = "Next >"
            _finishButton.Text = "Finish"
            _cancelButton.Text = "Cancel"
            _helpButton.Text = "Help"
            _helpButton.Visible = False
            _footer.Controls.AddRange(New Control() {_helpButton, _backButton, _nextButton, _finishButton, _cancelButton})
            AddHandler _backButton.Click, Sub(s, e) GoBack()
            AddHandler _nextButton.Click, Sub(s, e) GoNext()
            AddHandler _finishButton.Click, Sub(s, e) Finish()
            AddHandler _cancelButton.Click, Sub(s, e) CancelWizard()
            Controls.Add(_header)
            Controls.Add(_footer)
        End Sub

        Public ReadOnly Property WizardPages As WizardPageCollection
            Get
                Return _pages
            End Get
        End Property

        ''' <summary>
        ''' ButtonStyle, FinishButtonTabIndex, HeaderCaptionFont, HeaderDescriptionFont,
        ''' HeaderDescriptionVisible, HeaderImageVisible, BorderStyle, HeaderStyle and FooterStyle
        ''' are only stored in this stub. The caption always uses a bold copy of the control's font.
        ''' The description and image always show on interior pages. DotNetBar's Wizard applies
        ''' these fonts, visibility flags, border and header and footer styles.
        ''' </summary>
        Public Property ButtonStyle As eWizardStyle
        ''' <summary>
        ''' LicenseKey is only stored here and is checked nowhere in this stub.
        ''' </summary>
        Public Property LicenseKey As String = ""
        Public Property FinishButtonTabIndex As Integer
        Public Property HeaderCaptionFont As Font
        Public Property HeaderDescriptionFont As Font
        Public Property HeaderDescriptionIndent As Integer
        Public Property HeaderDescriptionVisible As Boolean = True
        Public Property HeaderImageVisible As Boolean = True
        Public Property BorderStyle As BorderStyle
        Public ReadOnly Property HeaderStyle As New ElementStyle
        Public ReadOnly Property FooterStyle As New ElementStyle

        Private _headerHeight As Integer = 60

        Public Property HeaderHeight As Integer
            Get
                Return _headerHeight
            End Get
            Set(value As Integer)
                _headerHeight = value
                PerformLayout()
            End Set
        End Property

        Public Property HeaderImage As Image
            Get
                Return _image.Image
            End Get
            Set(value As Image)
                _image.Image = value
            End Set
        End Property

        Public Property HelpButtonVisible As Boolean
            Get
                Return _helpButton.Visible
            End Get
            Set(value As Boolean)
                _helpButton.Visible = value
            End Set
        End Property

        Public Property CancelButtonText As String
            Get
                Return _cancelButton.Text
            End Get
            Set(value As String)
                _cancelButton.Text = value
            End Set
        End Property

        Private Property SelectedPage As WizardPage
            Get
                Return _selected
            End Get
            Set(value As WizardPage)
                If value Is _selected OrElse value Is Nothing Then Return
                Dim e As New WizardCancelPageChangeEventArgs(_selected, value)
                RaiseEvent WizardPageChanging(Me, e)
                If e.Cancel OrElse e.NewPage Is Nothing Then Return
                _selected = e.NewPage
                ShowPage()
            End Set
        End Property

        Private Sub GoNext()
            If _selected Is Nothing Then Return
            Dim e As New CancelEventArgs
            _selected.OnNext(e)
            If Not e.Cancel Then RaiseEvent NextButtonClick(Me, e)
            If e.Cancel Then Return
            Dim i = _pages.IndexOf(_selected)
            If i < _pages.Count - 1 Then SelectedPage = _pages(i + 1)
        End Sub

        Private Sub GoBack()
            If _selected Is Nothing Then Return
            Dim i = _pages.IndexOf(_selected)
            If i > 0 Then SelectedPage = _pages(i - 1)
        End Sub

        Private Sub Finish()
            Dim e As New CancelEventArgs
            If _selected IsNot Nothing Then _selected.OnFinish(e)
            If Not e.Cancel Then RaiseEvent FinishButtonClick(Me, e)
            If e.Cancel Then Return
            Dim f = FindForm()
            If f IsNot Nothing AndAlso f.Modal Then f.DialogResult = DialogResult.OK
        End Sub

        Private Sub CancelWizard()
            Dim e As New CancelEventArgs
            If _selected IsNot Nothing Then _selected.OnCancel(e)
            If Not e.Cancel Then RaiseEvent CancelButtonClick(Me, e)
            If e.Cancel Then Return
            Dim f = FindForm()
            If f IsNot Nothing AndAlso f.Modal Then f.DialogResult = DialogResult.Cancel
        End Sub

        Friend Sub ShowPage()
            If _selected Is Nothing OrElse Not _pages.Contains(_selected) Then _selected = _pages.FirstOrDefault()
            For Each p In _pages
                p.Visible = p Is _selected
            Next
            If _selected IsNot Nothing Then
                _caption.Text = _selected.PageTitle
                _description.Text = _selected.PageDescription
                _header.Visible = _selected.InteriorPage
            End If
            UpdateButtons()
            PerformLayout()
        End Sub

        Private Shared Function State(s As eWizardButtonState, auto As Boolean) As Boolean
            If s = eWizardButtonState.True Then Return True
            If s = eWizardButtonState.False Then Return False
            Return auto
        End Function

        Friend Sub UpdateButtons()
            If _selected Is Nothing Then Return
            Dim i = _pages.IndexOf(_selected)
            Dim last = i = _pages.Count - 1
            _backButton.Enabled = i > 0
            _nextButton.Enabled = State(_selected.NextButtonEnabled, Not last)
            _nextButton.Visible = State(_selected.NextButtonVisible, True)
            _finishButton.Enabled = State(_selected.FinishButtonEnabled, last)
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ShowPage()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim w = ClientSize.Width, h = ClientSize.Height
            Dim hh = If(_selected IsNot Nothing AndAlso _selected.InteriorPage, _headerHeight, 0)
            _header.SetBounds(0, 0, w, hh)
            _image.SetBounds(w - hh, 4, hh - 8, hh - 8)
            _caption.SetBounds(10, 6, Math.Max(0, w - hh - 20), 18)
            _description.SetBounds(10 + HeaderDescriptionIndent, 26, Math.Max(0, w - hh - 30), Math.Max(0, hh - 28))
            Dim fh = 44
            _footer.SetBounds(0, h - fh, w, fh)
            Dim bw = 75, bh = 24, y = 10
            _cancelButton.SetBounds(w - bw - 10, y, bw, bh)
            _finishButton.SetBounds(w - 2 * bw - 20, y, bw, bh)
            _nextButton.SetBounds(w - 3 * bw - 30, y, bw, bh)
            _backButton.SetBounds(w - 4 * bw - 32, y, bw, bh)
            _helpButton.SetBounds(10, y, bw, bh)
            For Each p In _pages
                p.Dock = DockStyle.None
                p.SetBounds(0, hh, w, Math.Max(0, h - hh - fh))
            Next
        End Sub
    End Class

    ''' <summary>Text of a rich tooltip.</summary>
    Public Class SuperTooltipInfo
        Public Property HeaderText As String = ""
        Public Property FooterText As String = ""
        Public Property BodyText As String = ""
        Public Property BodyImage As Image
        Public Property FooterImage As Image
        Public Property Color As eTooltipColor
        Public Property HeaderVisible As Boolean = True
        Public Property FooterVisible As Boolean = True
        Public Property CustomSize As Size

        Public Sub New()
        End Sub

        Public Sub New(headerText As String, footerText As String, bodyText As String, bodyImage As Image, footerImage As Image, color As eTooltipColor)
            Me.HeaderText = headerText
            Me.FooterText = footerText
            Me.BodyText = bodyText
            Me.BodyImage = bodyImage
            Me.FooterImage = footerImage
            Me.Color = color
        End Sub

        Public Sub New(headerText As String, footerText As String, bodyText As String, bodyImage As Image, footerImage As Image, color As eTooltipColor, headerVisible As Boolean, footerVisible As Boolean, customSize As Size)
            Me.New(headerText, footerText, bodyText, bodyImage, footerImage, color)
            Me.HeaderVisible = headerVisible
            Me.FooterVisible = footerVisible
            Me.CustomSize = customSize
        End Sub
    End Class

    ''' <summary>Shows tooltips for controls and items.</summary>
    Public Class SuperTooltip
        Inherits Component

        Private ReadOnly _tip As New ToolTip
        Private ReadOnly _infos As New Dictionary(Of Object, SuperTooltipInfo)

        Public Event BeforeTooltipDisplay As SuperTooltipEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property LicenseKey As String = ""

        Private Function GetSuperTooltip(source As Object) As SuperTooltipInfo
            Dim info As SuperTooltipInfo = Nothing
            _infos.TryGetValue(source, info)
            Return info
        End Function

        ''' <summary>Gives a control or item a tooltip; Nothing takes it away.</summary>
        Public Sub SetSuperTooltip(source As Object, info As SuperTooltipInfo)
            If info Is Nothing Then
                _infos.Remove(source)
            Else
                _infos(source) = info
            End If
            Dim text = If(info Is Nothing, "", TooltipText(info))
            Dim c = TryCast(source, Control)
            If c IsNot Nothing Then
                _tip.SetToolTip(c, text)
                RemoveHandler c.MouseEnter, AddressOf ControlEnter
                AddHandler c.MouseEnter, AddressOf ControlEnter
            End If
            Dim i = TryCast(source, BaseItem)
            If i IsNot Nothing AndAlso i.Tooltip = "" Then i.Tooltip = text
        End Sub

        ''' <summary>
        ''' Only the header and the body, with its tags stripped, reach the plain ToolTip. The
        ''' header shows even when HeaderVisible is False. Footer text, both images, Color and
        ''' CustomSize are ignored. DotNetBar's SuperTooltip draws a rich window with separate
        ''' header, body and footer, their images and a colour scheme.
        ''' </summary>
        Private Shared Function TooltipText(info As SuperTooltipInfo) As String
            Dim parts As New List(Of String)
            If Not String.IsNullOrEmpty(info.HeaderText) Then parts.Add(info.HeaderText)
            If Not String.IsNullOrEmpty(info.BodyText) Then parts.Add(Regex.Replace(info.BodyText, "<[^>]+>", ""))
            Return String.Join(vbCrLf, parts)
        End Function

        Private Sub ControlEnter(sender As Object, e As EventArgs)
            Dim info = GetSuperTooltip(sender)
            If info Is Nothing Then Return
            Dim a As New SuperTooltipEventArgs(sender, info, Control.MousePosition)
            RaiseEvent BeforeTooltipDisplay(Me, a)
            _tip.SetToolTip(DirectCast(sender, Control), If(a.Cancel, "", TooltipText(a.TooltipInfo)))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Keeps the application's look; changing it changes no picture here.</summary>
    Public Class StyleManager
        Inherits Component

        Private Shared _style As eStyle
        Private Shared _tint As Color = Color.Empty

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Shared Property Style As eStyle
            Get
                Return _style
            End Get
            Set(value As eStyle)
                _style = value
            End Set
        End Property

        Public Shared Property ColorTint As Color
            Get
                Return _tint
            End Get
            Set(value As Color)
                _tint = value
            End Set
        End Property

        Public Property ManagerStyle As eStyle
            Get
                Return _style
            End Get
            Set(value As eStyle)
                _style = value
            End Set
        End Property

        Public Property ManagerColorTint As Color
            Get
                Return _tint
            End Get
            Set(value As Color)
                _tint = value
            End Set
        End Property

        Public Shared Sub ChangeStyle(newStyle As eStyle, colorTint As Color)
            _style = newStyle
            _tint = colorTint
        End Sub
    End Class

    ''' <summary>The message box; shows the system message box with the text's markup as plain text.</summary>
    Public NotInheritable Class MessageBoxEx
        Private Sub New()
        End Sub

        Private Shared ReadOnly MarkupTag As New Regex("<\s*/?\s*(b|i|u|br|p|a|font|div|span|strong|em)\b[^>]*>", RegexOptions.IgnoreCase)

        ''' <summary>Markup as plain text: br breaks the line, other tags are dropped.</summary>
        Private Shared Function Plain(text As String) As String
            If text Is Nothing OrElse Not MarkupTag.IsMatch(text) Then Return text
            text = MarkupTag.Replace(text, Function(m) If(m.Groups(1).Value.ToLowerInvariant = "br", vbCrLf, ""))
            Return text.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&nbsp;", " ").Replace("&quot;", """").Replace("&amp;", "&")
        End Function


        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(Plain(text))
        End Function

        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(Plain(text), caption)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons, icon)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(Plain(text), caption, buttons, icon, defaultButton)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String) As DialogResult
            Return MessageBox.Show(owner, Plain(text))
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption, buttons)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption, buttons, icon)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(owner, Plain(text), caption, buttons, icon, defaultButton)
        End Function

        ''' <summary>topMost keeps the box above other windows; with an owner the box is above it anyway.</summary>
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, topMost As Boolean) As DialogResult
            If owner Is Nothing AndAlso topMost Then
                Using top As New Form
                    top.TopMost = True
                    Return MessageBox.Show(top, Plain(text), caption, buttons, icon, defaultButton)
                End Using
            End If
            Return MessageBox.Show(owner, Plain(text), caption, buttons, icon, defaultButton)
        End Function
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Validator

    Public Enum eHighlightColor
        None
        Red
    End Enum

    ''' <summary>Checks a control's text against a regular expression.</summary>
    Public Class RegularExpressionValidator
        Inherits Component

        Public Sub New()
        End Sub

        ''' <summary>
        ''' In this stub the validator holds only ErrorMessage and HighlightColor. It has no
        ''' expression or control to check and validates nothing. DotNetBar's validator tests a
        ''' control's text against its expression and highlights the control on failure.
        ''' </summary>
        Public Property ErrorMessage As String = ""
        Public Property HighlightColor As eHighlightColor

    End Class

End Namespace
