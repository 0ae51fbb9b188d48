' Replacement for the DevComponents DotNetBar library: forms, ribbon control, ribbon tabs, panels and bars.

Namespace DevComponents.DotNetBar

    ''' <summary>Dispatches item shortcuts of the controls on a form.</summary>
    Friend Module ShortcutDispatch

        ''' <summary>Runs the item that has the key as shortcut; False when there is none.</summary>
        Friend Function Dispatch(form As Form, keyData As Keys) As Boolean
            If DotNetBarManager.AutoDispatches(form, keyData) Then Return False
            Dim item = Find(form, keyData)
            If item Is Nothing Then Return False
            item.RaiseClick()
            Return True
        End Function

        Private Function Find(c As Control, key As Keys) As BaseItem
            Dim items As IEnumerable(Of BaseItem) = Nothing
            If TypeOf c Is Bar Then items = DirectCast(c, Bar).Items
            If TypeOf c Is RibbonBar Then items = DirectCast(c, RibbonBar).Items
            If TypeOf c Is ItemPanel Then items = DirectCast(c, ItemPanel).Items
            If TypeOf c Is RibbonControl Then items = DirectCast(c, RibbonControl).Items
            If items IsNot Nothing AndAlso Active(c) Then
                For Each i In items
                    If Not i.Enabled Then Continue For
                    Dim f = i.FindShortcut(key)
                    If f IsNot Nothing AndAlso f.Enabled Then Return f
                Next
            End If
            For Each child As Control In c.Controls
                Dim f = Find(child, key)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Items count while shown, or while they sit in a ribbon (any tab).</summary>
        Private Function Active(c As Control) As Boolean
            Dim p = c
            Dim shown = True
            While p IsNot Nothing
                If TypeOf p Is RibbonControl Then Return p.Visible
                If Not p.Visible AndAlso Not TypeOf p Is Form Then shown = False
                p = p.Parent
            End While
            Return shown
        End Function
    End Module

    ''' <summary>A strip of ribbon items: their mnemonic letters act only with Alt, as a ribbon's do.</summary>
    Friend Class RibbonStrip
        Inherits ToolStrip

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
        End Sub

        Protected Overrides Function ProcessMnemonic(charCode As Char) As Boolean
            Return (Control.ModifierKeys And Keys.Alt) = Keys.Alt AndAlso MyBase.ProcessMnemonic(charCode)
        End Function
    End Class

    ''' <summary>A form in the Office 2007 look; a plain form here.</summary>
    Public Class Office2007Form
        Inherits Form

        Public Property EnableGlass As Boolean

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If MyBase.ProcessCmdKey(msg, keyData) Then Return True
            Return ShortcutDispatch.Dispatch(Me, keyData)
        End Function
    End Class

    ''' <summary>A form that holds a ribbon; a plain form here.</summary>
    Public Class Office2007RibbonForm
        Inherits Form

        Public Property EnableGlass As Boolean

        Private _loadRaised As Boolean

        ''' <summary>
        ''' Load is raised once, at the first showing, as in .NET; Mono raises it again when the
        ''' window handle is made anew (e.g. after ShowInTaskbar changes).
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            If _loadRaised Then Return
            _loadRaised = True
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If MyBase.ProcessCmdKey(msg, keyData) Then Return True
            Return ShortcutDispatch.Dispatch(Me, keyData)
        End Function
    End Class

    ''' <summary>A tab of the ribbon; selecting it shows its panel.</summary>
    Public Class RibbonTabItem
        Inherits BaseItem

        Private _panel As RibbonPanel
        Private _checked As Boolean

        Public Sub New()
        End Sub

        Public Property Panel As RibbonPanel
            Get
                Return _panel
            End Get
            Set(value As RibbonPanel)
                _panel = value
                If value IsNot Nothing Then value.RibbonTabItem = Me
                RebuildHost()
            End Set
        End Property

        ''' <summary>True while this tab is the selected tab.</summary>
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                Dim r = TryCast(ContainerControl, RibbonControl)
                If value AndAlso r IsNot Nothing Then
                    r.SelectedRibbonTabItem = Me
                Else
                    _checked = value
                End If
            End Set
        End Property

        Friend Sub SetChecked(value As Boolean)
            _checked = value
            Dim b = TryCast(_tool, ToolStripButton)
            If b IsNot Nothing Then b.Checked = value
        End Sub

        Public Sub [Select]()
            Checked = True
        End Sub

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Dim b As New ToolStripButton
            AddHandler b.Click, Sub(s, e)
                                    Dim r = TryCast(ContainerControl, RibbonControl)
                                    If r IsNot Nothing Then r.SelectedRibbonTabItem = Me
                                    RaiseClick()
                                End Sub
            Return b
        End Function

        Friend Overrides Sub UpdateTool()
            MyBase.UpdateTool()
            Dim b = TryCast(_tool, ToolStripButton)
            If b IsNot Nothing Then b.Checked = _checked
        End Sub

        Friend Overrides Sub OnVisibleChanged()
            Dim r = TryCast(ContainerControl, RibbonControl)
            If r IsNot Nothing AndAlso Not Visible AndAlso r.SelectedRibbonTabItem Is Me Then r.SelectFirstVisibleRibbonTab()
        End Sub
    End Class

    ''' <summary>The ribbon: a header row (application button, quick access items, tabs) and the selected tab's panel.</summary>
    <ToolboxItem(False)> _
    Public Class RibbonControl
        Inherits Control
        Implements IItemHost

        Private ReadOnly _items As SubItemsCollection
        Private ReadOnly _qat As SubItemsCollection
        Private ReadOnly _header As New RibbonStrip

        ''' <summary>The strip shows its items in the control's font.</summary>
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            _header.Font = Font
        End Sub
        Private _selected As RibbonTabItem
        Private _expanded As Boolean = True
        Private _expandedHeight As Integer

        Public Event AfterQatDialogChangesApplied As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _items = New SubItemsCollection(Me)
            _qat = New SubItemsCollection(Me)
            _header.GripStyle = ToolStripGripStyle.Hidden
            _header.Font = Font
            _header.Dock = DockStyle.None
            AddHandler _header.MouseDoubleClick, Sub(s, e) Expanded = Not Expanded
            Controls.Add(_header)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property QuickToolbarItems As SubItemsCollection
            Get
                Return _qat
            End Get
        End Property

        Public Property Style As eDotNetBarStyle
        Public Property LicenseKey As String = ""
        Public Property CanCustomize As Boolean = True

        ''' <summary>Names of the quick access items, separated by commas; setting it shows only those.</summary>
        Public Property QatLayout As String
            Get
                Return String.Join(",", _qat.Where(Function(i) i.Visible).Select(Function(i) i.Name))
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Return
                Dim names = value.Split(","c)
                For Each i In _qat
                    If Not TypeOf i Is QatCustomizeItem AndAlso Not TypeOf i Is Office2007StartButton Then i.Visible = names.Contains(i.Name)
                Next
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                If Not value Then _expandedHeight = Height
                _expanded = value
                If value Then
                    If _expandedHeight > 0 Then Height = _expandedHeight
                Else
                    Height = _header.PreferredSize.Height + 2
                End If
                PerformLayout()
            End Set
        End Property

        Public Property SelectedRibbonTabItem As RibbonTabItem
            Get
                Return _selected
            End Get
            Set(value As RibbonTabItem)
                If value Is _selected Then Return
                If _selected IsNot Nothing Then _selected.SetChecked(False)
                _selected = value
                If value IsNot Nothing Then value.SetChecked(True)
                ShowSelectedPanel()
            End Set
        End Property

        Public Sub SelectFirstVisibleRibbonTab()
            For Each i In _items
                Dim t = TryCast(i, RibbonTabItem)
                If t IsNot Nothing AndAlso t.Visible Then
                    SelectedRibbonTabItem = t
                    Return
                End If
            Next
            SelectedRibbonTabItem = Nothing
        End Sub

        Public Sub RecalcLayout()
            RebuildItems()
        End Sub

        Friend Sub RebuildItems() Implements IItemHost.RebuildItems
            _header.Items.Clear()
            Dim tabs As New List(Of BaseItem)
            Dim others As New List(Of BaseItem)
            For Each i In _items
                If TypeOf i Is RibbonTabItem Then tabs.Add(i) Else others.Add(i)
            Next
            For Each t In BaseItem.BuildToolItems(others.Concat(_qat).Where(Function(i) TypeOf i Is Office2007StartButton), False)
                _header.Items.Add(t)
            Next
            For Each t In BaseItem.BuildToolItems(_qat.Where(Function(i) Not TypeOf i Is Office2007StartButton), False)
                _header.Items.Add(t)
            Next
            If _header.Items.Count > 0 Then _header.Items.Add(New ToolStripSeparator)
            For Each t In BaseItem.BuildToolItems(tabs, False)
                _header.Items.Add(t)
            Next
            For Each t In BaseItem.BuildToolItems(others.Where(Function(i) Not TypeOf i Is Office2007StartButton), False)
                t.Alignment = ToolStripItemAlignment.Right
                _header.Items.Add(t)
            Next
            If _selected IsNot Nothing AndAlso Not _items.Contains(_selected) Then _selected = Nothing
            If _selected Is Nothing Then SelectFirstVisibleRibbonTab()
            ShowSelectedPanel()
        End Sub

        Private Sub ShowSelectedPanel()
            For Each c As Control In Controls
                Dim p = TryCast(c, RibbonPanel)
                If p IsNot Nothing Then p.Visible = _selected IsNot Nothing AndAlso _selected.Panel Is p
            Next
            For Each i In _items
                Dim t = TryCast(i, RibbonTabItem)
                If t IsNot Nothing AndAlso t.Panel IsNot Nothing AndAlso t.Panel.Parent IsNot Me Then
                    Controls.Add(t.Panel)
                    t.Panel.Visible = t Is _selected
                End If
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            RebuildItems()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim h = _header.PreferredSize.Height
            _header.SetBounds(0, 0, Width, h)
            For Each c As Control In Controls
                If TypeOf c Is RibbonPanel Then
                    c.Dock = DockStyle.None
                    c.SetBounds(0, h, Width, Math.Max(0, Height - h))
                End If
            Next
        End Sub
    End Class

    ''' <summary>The panel of a ribbon tab; holds ribbon bars side by side.</summary>
    Public Class RibbonPanel
        Inherits Panel

        Public Sub New()
        End Sub

        Public Property RibbonTabItem As RibbonTabItem
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle

        ''' <summary>Groups that do not fit the panel's width collapse, the rightmost first.</summary>
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            If Visible Then
                Dim bars = Controls.OfType(Of RibbonBar)().Where(Function(b) b.Visible AndAlso b.Dock = DockStyle.Left).ToList()
                Dim room = ClientSize.Width - bars.Sum(Function(b) b.FullWidth)
                For Each b In bars
                    b.Collapsed = room < 0 AndAlso b.AutoOverflowEnabled
                    If b.Collapsed Then room += b.FullWidth - b.CollapsedWidth
                Next
            End If
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then PerformLayout()
        End Sub
    End Class

    ''' <summary>
    ''' A panel of ribbon bars that an editor brings into the main ribbon as an extra tab while it is active.
    ''' </summary>
    Public Class RibbonBarMergeContainer
        Inherits RibbonPanel
        Implements ISupportInitialize

        Private _homeParent As Control
        Private _homeIndex As Integer

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property RibbonTabText As String = ""

        ''' <summary>Adds a tab named RibbonTabText to the ribbon and shows this panel as its panel.</summary>
        Public Sub MergeRibbonBars(ribbon As RibbonControl)
            If ribbon Is Nothing Then Return
            If RibbonTabItem IsNot Nothing AndAlso ribbon.Items.Contains(RibbonTabItem) Then Return
            If Parent IsNot ribbon Then
                _homeParent = Parent
                If _homeParent IsNot Nothing Then _homeIndex = _homeParent.Controls.GetChildIndex(Me)
            End If
            Dim tab As New RibbonTabItem
            tab.Name = Name
            tab.Text = RibbonTabText
            ribbon.Controls.Add(Me)
            tab.Panel = Me
            ribbon.Items.Add(tab)
        End Sub

        ''' <summary>Takes this panel's tab out of the ribbon and puts the panel back where it was.</summary>
        Public Sub RemoveMergedRibbonBars(ribbon As RibbonControl)
            If ribbon Is Nothing Then Return
            Dim tab = RibbonTabItem
            If tab IsNot Nothing AndAlso ribbon.Items.Contains(tab) Then
                If ribbon.SelectedRibbonTabItem Is tab Then ribbon.SelectFirstVisibleRibbonTab()
                ribbon.Items.Remove(tab)
            End If
            If Parent Is ribbon Then
                ribbon.Controls.Remove(Me)
                Visible = False
                If _homeParent IsNot Nothing AndAlso Not _homeParent.IsDisposed Then
                    _homeParent.Controls.Add(Me)
                    _homeParent.Controls.SetChildIndex(Me, _homeIndex)
                End If
            End If
        End Sub
    End Class

    ''' <summary>A group of items in a ribbon panel, with its title under the items.</summary>
    <ToolboxItem(False)> _
    Public Class RibbonBar
        Inherits Control
        Implements IItemHost

        Private ReadOnly _items As SubItemsCollection
        Private ReadOnly _strip As New RibbonStrip

        ''' <summary>The strip shows its items in the control's font.</summary>
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            _strip.Font = Font
        End Sub
        Private ReadOnly _title As New Label
        Private ReadOnly _more As New GroupButton
        Private _popup As ToolStripDropDown
        Private _fullWidth As Integer
        Private _collapsed As Boolean

        Public Event DialogLauncherMouseDown As MouseEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _items = New SubItemsCollection(Me)
            _strip.GripStyle = ToolStripGripStyle.Hidden
            _strip.Font = Font
            _strip.Dock = DockStyle.None
            _strip.AutoSize = False
            _strip.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            _title.AutoSize = False
            _title.TextAlign = ContentAlignment.MiddleCenter
            AddHandler _title.MouseDown, Sub(s, e) RaiseEvent DialogLauncherMouseDown(Me, e)
            _more.Visible = False
            AddHandler _more.Click, Sub(s, e) DropDownItems()
            AddHandler _strip.ItemClicked, AddressOf CloseDropDown
            Controls.Add(_strip)
            Controls.Add(_title)
            Controls.Add(_more)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _items
            End Get
        End Property

        Public Property AutoOverflowEnabled As Boolean = True
        Public Property CanCustomize As Boolean = True
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property LicenseKey As String = ""
        Public Property ResizeOrderIndex As Integer
        Public Property Style As eDotNetBarStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property BackgroundMouseOverStyle As New ElementStyle
        Public ReadOnly Property TitleStyle As New ElementStyle
        Public ReadOnly Property TitleStyleMouseOver As New ElementStyle

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            _title.Text = Text
            _more.Text = Text & " " & ChrW(&H25BE)
        End Sub

        ''' <summary>The width that shows all items.</summary>
        Friend ReadOnly Property FullWidth As Integer
            Get
                Return _fullWidth
            End Get
        End Property

        Friend ReadOnly Property CollapsedWidth As Integer
            Get
                Return Math.Max(TextRenderer.MeasureText(_more.Text, Font).Width + 16, 40)
            End Get
        End Property

        ''' <summary>While the ribbon is too narrow the group is one button that drops its items down.</summary>
        Friend Property Collapsed As Boolean
            Get
                Return _collapsed
            End Get
            Set(value As Boolean)
                If value = _collapsed Then Return
                _collapsed = value
                If Not value AndAlso _popup IsNot Nothing AndAlso _popup.Visible Then _popup.Close()
                Width = If(value, CollapsedWidth, _fullWidth)
                PerformLayout()
            End Set
        End Property

        ''' <summary>Shows the group's items in a drop-down under its button; they come back when it closes.</summary>
        Private Sub DropDownItems()
            ' The panel is made at its size: Mono leaves a hosted control where it centred it in its host's first size.
            Dim host As New ToolStripControlHost(New Panel With {.Size = New Size(_fullWidth, _strip.Height)}) With {.AutoSize = False, .Margin = Padding.Empty, .Size = New Size(_fullWidth, _strip.Height)}
            _popup = New GroupDropDown With {.Padding = Padding.Empty}
            _popup.Items.Add(host)
            host.Control.Controls.Add(_strip)
            _strip.SetBounds(0, 0, _fullWidth, _strip.Height)
            _strip.Visible = True
            ' A closed drop-down is not disposed: Mono may still hand it the keys it captured.
            AddHandler _popup.Closed, Sub(s, e)
                                          Controls.Add(_strip)
                                          PerformLayout()
                                      End Sub
            _popup.Show(_more, New Point(0, _more.Height))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _popup IsNot Nothing AndAlso Not _popup.IsDisposed Then _popup.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>A click on an item of the dropped-down group, or of an item's menu, closes the drop-down.</summary>
        Private Sub CloseDropDown(sender As Object, e As ToolStripItemClickedEventArgs)
            Dim d = TryCast(e.ClickedItem, ToolStripDropDownItem)
            If _popup IsNot Nothing AndAlso _popup.Visible AndAlso (d Is Nothing OrElse Not d.HasDropDownItems) Then BeginInvoke(New Action(AddressOf _popup.Close))
        End Sub

        ''' <summary>Mono raises a click on an item of a menu on the menu's owner item only.</summary>
        Private Sub CloseOnMenus(strip As ToolStrip)
            For Each d In strip.Items.OfType(Of ToolStripDropDownItem)()
                RemoveHandler d.DropDownItemClicked, AddressOf CloseDropDown
                AddHandler d.DropDownItemClicked, AddressOf CloseDropDown
            Next
        End Sub

        ''' <summary>A click on the button of a collapsed group leaves the keyboard focus where it was, as a click on the ribbon's items does.</summary>
        Private Class GroupButton
            Inherits Button

            Protected Overrides Sub WndProc(ByRef m As Message)
                Dim down = m.Msg = &H201
                If down Then SetStyle(ControlStyles.Selectable, False)
                MyBase.WndProc(m)
                If down Then SetStyle(ControlStyles.Selectable, True)
            End Sub
        End Class

        ''' <summary>
        ''' Mono's drop-down takes the keyboard when it shows and keeps it when Close hides it; only a
        ''' click on one of its own items gives it back. Closed, it gives it back as such a click does.
        ''' </summary>
        Private Class GroupDropDown
            Inherits ToolStripDropDown

            Protected Overrides Sub OnClosed(e As ToolStripDropDownClosedEventArgs)
                OnItemClicked(New ToolStripItemClickedEventArgs(Items(0)))
                MyBase.OnClosed(e)
            End Sub
        End Class

        Public Sub RecalcLayout()
            RebuildItems()
        End Sub

        Friend Sub RebuildItems() Implements IItemHost.RebuildItems
            _strip.Items.Clear()
            For Each i In _items
                If i.BeginGroup AndAlso _strip.Items.Count > 0 Then _strip.Items.Add(New ToolStripSeparator)
                Dim c = TryCast(i, ItemContainer)
                If c IsNot Nothing Then
                    Dim inner = ContainerStrip(c)
                    _strip.Items.Add(inner)
                Else
                    Dim t = i.GetToolItem(False)
                    If t IsNot Nothing Then _strip.Items.Add(t)
                End If
            Next
            CloseOnMenus(_strip)
            Rehost(_strip)
            If Dock = DockStyle.Left OrElse Dock = DockStyle.Right Then
                Dim w = 0
                For Each t As ToolStripItem In _strip.Items
                    If t.Available Then w += t.GetPreferredSize(Size.Empty).Width + t.Margin.Horizontal
                Next
                _fullWidth = Math.Max(Math.Max(w + 8, TextRenderer.MeasureText(Text, Font).Width + 10), 40)
                Width = If(_collapsed, CollapsedWidth, _fullWidth)
            End If
            PerformLayout()
        End Sub

        ''' <summary>An item container is shown as a small strip of its own, stacked as its orientation says.</summary>
        Private Function ContainerStrip(c As ItemContainer) As ToolStripItem
            Dim ts As New RibbonStrip
            ts.GripStyle = ToolStripGripStyle.Hidden
            ts.Font = Font
            ts.Dock = DockStyle.None
            ts.BackColor = SystemColors.Control
            ts.RenderMode = ToolStripRenderMode.System
            ts.Padding = New Padding(0)
            ts.LayoutStyle = If(c.LayoutOrientation = eOrientation.Vertical, ToolStripLayoutStyle.VerticalStackWithOverflow, ToolStripLayoutStyle.HorizontalStackWithOverflow)
            AddHandler ts.ItemClicked, AddressOf CloseDropDown
            For Each i In c.SubItems
                Dim inner = TryCast(i, ItemContainer)
                If inner Is Nothing Then ts.Items.AddRange(BaseItem.BuildToolItems({i}, False).ToArray()) Else ts.Items.Add(ContainerStrip(inner))
            Next
            CloseOnMenus(ts)
            ' Mono lays out a hosted strip before it is sized: its size is summed from the items'.
            Dim vertical = c.LayoutOrientation = eOrientation.Vertical, w = 0, h = 0
            For Each t As ToolStripItem In ts.Items
                Dim sz = If(TypeOf t Is ToolStripControlHost, t.Size, t.GetPreferredSize(Size.Empty)) + t.Margin.Size
                w = If(vertical, Math.Max(w, sz.Width), w + sz.Width)
                h = If(vertical, h + sz.Height, Math.Max(h, sz.Height))
            Next
            ts.CanOverflow = False
            ts.AutoSize = False
            ts.Size = New Size(w + 2, h + 2)
            Dim host = Keep(New ToolStripControlHost(ts))
            host.AutoSize = False
            host.Size = ts.Size
            host.Visible = c.Visible
            Return host
        End Function

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' A handle made again (the form's taskbar setting changed) keeps the items built for the
            ' first: new strips sized while the form's windows are remade give X errors.
            If Not RecreatingHandle Then RebuildItems()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim th = Font.Height + 4
            _more.Visible = _collapsed
            If _strip.Parent Is Me Then _strip.Visible = Not _collapsed
            _more.SetBounds(0, 0, Width, Math.Max(0, Height - th))
            _strip.SetBounds(0, 0, If(_strip.Parent Is Me, Width, _fullWidth), Math.Max(0, Height - th))
            _title.SetBounds(0, Math.Max(0, Height - th), Width, th)
        End Sub
    End Class

End Namespace
