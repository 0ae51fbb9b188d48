' Replacement for the DevComponents DotNetBar library: bars, dock sites, dock tabs and the dock manager.

Imports System.Xml

Namespace DevComponents.DotNetBar

    ''' <summary>One tab of a dock bar; its Control is shown while the tab is selected.</summary>
    Public Class DockContainerItem
        Inherits BaseItem

        Private _control As Control
        Private _image As Image

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        ''' <summary>
        ''' This stub only stores DefaultFloatingSize and never floats a tab, while DotNetBar uses
        ''' this size when the tab is torn off into a floating window.
        ''' </summary>
        Public Property DefaultFloatingSize As Size

        ''' <summary>Selects this tab and gives its control the focus.</summary>
        Public Sub Focus()
            Selected = True
            If _control IsNot Nothing Then _control.Focus()
        End Sub

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                RebuildHost()
            End Set
        End Property

        Public Overrides Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                Dim p = TryCast(value, PanelDockContainer)
                If p IsNot Nothing Then p.DockContainerItem = Me
                RebuildHost()
            End Set
        End Property

        ''' <summary>True while this is the selected tab of its bar.</summary>
        Public Property Selected As Boolean
            Get
                Dim b = TryCast(ContainerControl, Bar)
                Return b IsNot Nothing AndAlso b.SelectedDockContainerItem Is Me
            End Get
            Set(value As Boolean)
                Dim b = TryCast(ContainerControl, Bar)
                If value AndAlso b IsNot Nothing Then b.SelectedDockContainerItem = Me
            End Set
        End Property

        Friend Overrides Sub OnVisibleChanged()
            Dim b = TryCast(ContainerControl, Bar)
            If b IsNot Nothing Then b.OnTabVisibleChanged(Me)
        End Sub

        Friend Overrides Sub UpdateTool()
            RebuildHost()
        End Sub

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return Nothing
        End Function
    End Class

    ''' <summary>The panel shown by a dock tab.</summary>
    Public Class PanelDockContainer
        Inherits Panel

        Public Sub New()
        End Sub

        Public Property DockContainerItem As DockContainerItem
        ''' <summary>
        ''' Here ColorSchemeStyle and Style are only stored and do not change how the panel is
        ''' painted, unlike DotNetBar, where they style the panel.
        ''' </summary>
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ItemStyle
    End Class

    ''' <summary>
    ''' A bar. With DockContainerItems it shows one tab per item and the selected item's control;
    ''' otherwise it shows its items as a toolbar.
    ''' </summary>
    <ToolboxItem(False)> _
    Public Class Bar
        Inherits Control
        Implements IItemHost, ISupportInitialize

        Private ReadOnly _items As SubItemsCollection
        Private ReadOnly _strip As New ToolStrip

        ''' <summary>The strip shows its items in the control's font.</summary>
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            _strip.Font = Font
        End Sub
        Private _tabs As TabStrip
        Private _syncingTabs As Boolean
        Private ReadOnly _caption As New Panel
        Private ReadOnly _captionText As New Label
        Private ReadOnly _captionClose As New SmallButton
        Private ReadOnly _captionPin As New SmallButton
        Private _selected As DockContainerItem
        Private _autoHide As Boolean
        Private _shown As Boolean = True
        Private _rebuilding As Boolean
        Private _rebuildAgain As Boolean

        Public Event DockTabChange As DockTabChangeEventHandler
        Public Event DockTabClosing As DockTabClosingEventHandler
        Public Event DockTabClosed As DockTabClosingEventHandler
        Public Event AutoHideChanged As EventHandler
        Public Event BarClosing As BarClosingEventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _items = New SubItemsCollection(Me)
            _strip.GripStyle = ToolStripGripStyle.Hidden
            _strip.Font = Font
            _strip.Dock = DockStyle.None
            _strip.CanOverflow = True
            ' Mono dismisses the strip's items on a click of an item, not its overflow: it would stay open.
            AddHandler _strip.OverflowButton.DropDown.ItemClicked, Sub(s, e) _strip.OverflowButton.HideDropDown()
            _captionText.AutoSize = False
            _captionText.Dock = DockStyle.Fill
            _captionText.TextAlign = ContentAlignment.MiddleLeft
            _caption.BackColor = SystemColors.ActiveCaption
            _caption.ForeColor = SystemColors.ActiveCaptionText
            _caption.Controls.Add(_captionText)
            _captionClose.Text = "x"
            _captionClose.FlatStyle = FlatStyle.Flat
            _captionClose.FlatAppearance.BorderSize = 0
            _captionClose.Size = New Size(18, 18)
            _captionClose.Dock = DockStyle.Right
            _caption.Controls.Add(_captionClose)
            AddHandler _captionClose.Click, Sub(s, e) CloseFromCaption()
            _captionPin.Text = "_"
            _captionPin.FlatStyle = FlatStyle.Flat
            _captionPin.FlatAppearance.BorderSize = 0
            _captionPin.Size = New Size(18, 18)
            _captionPin.Dock = DockStyle.Right
            _caption.Controls.Add(_captionPin)
            AddHandler _captionPin.Click, Sub(s, e) AutoHide = Not AutoHide
            Controls.Add(_strip)
            Controls.Add(_caption)
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _items
            End Get
        End Property

        Public Property LayoutType As eLayoutType
        Public Property GrabHandleStyle As eGrabHandleStyle
        ''' <summary>
        ''' Style, Stretch, ItemSpacing, the Padding values, RoundCorners, AntiAlias,
        ''' HideFloatingInactive, DockSide, InitalFloatLocation and ColorScheme are only stored in
        ''' this stub, and nothing here reads them, whereas DotNetBar uses them to lay out and draw
        ''' the bar.
        ''' </summary>
        Public Property Style As eDotNetBarStyle
        Public Property Stretch As Boolean
        Public Property ItemSpacing As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property RoundCorners As Boolean
        Public Property AntiAlias As Boolean
        Public Property CanHide As Boolean
        Public Property HideFloatingInactive As Boolean
        Public Property DockSide As eDockSide
        Public Property BarState As eBarState
        Public Property InitalFloatLocation As Point
        Public Property ColorScheme As New ColorScheme

        Public Property AutoHide As Boolean
            Get
                Return _autoHide
            End Get
            Set(value As Boolean)
                If value = _autoHide Then Return
                _autoHide = value
                Dim site = DockedSite
                ' A hidden bar whose auto-hide is switched is shown, docked or hidden away to its
                ' caption tab: the designer keeps such a bar hidden. It is shown once the pending
                ' messages are done, as a form being made (Load) may still have child windows that
                ' are not in place (Mono then reports an X error when the dock site's splitter is
                ' ordered among them).
                If Not _shown AndAlso site IsNot Nothing AndAlso DockItems().Any(Function(d) d.Visible) Then
                    Dim top = TopLevelControl
                    If top IsNot Nothing AndAlso top.IsHandleCreated Then top.BeginInvoke(New MethodInvoker(Sub() Visible = True)) Else Visible = True
                End If
                If site IsNot Nothing Then site.UpdateCollapsed()
                RaiseEvent AutoHideChanged(Me, EventArgs.Empty)
                Dim m = Manager
                If m IsNot Nothing Then m.OnAutoHideChanged(Me)
            End Set
        End Property

        ''' <summary>The dock site that holds this bar.</summary>
        Public ReadOnly Property DockedSite As DockSite
            Get
                Return TryCast(Parent, DockSite)
            End Get
        End Property

        Friend ReadOnly Property Manager As DotNetBarManager
            Get
                Dim s = DockedSite
                If s Is Nothing Then Return Nothing
                Return s.Manager
            End Get
        End Property

        Friend ReadOnly Property IsDockContainer As Boolean
            Get
                If LayoutType = eLayoutType.DockContainer Then Return True
                For Each i In _items
                    If TypeOf i Is DockContainerItem Then Return True
                Next
                Return False
            End Get
        End Property

        Private Function DockItems() As List(Of DockContainerItem)
            Dim l As New List(Of DockContainerItem)
            For Each i In _items
                Dim d = TryCast(i, DockContainerItem)
                If d IsNot Nothing Then l.Add(d)
            Next
            Return l
        End Function

        ''' <summary>Index in Items of the selected tab.</summary>
        Public Property SelectedDockTab As Integer
            Get
                If _selected Is Nothing Then Return -1
                Return _items.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= _items.Count Then
                    SelectedDockContainerItem = Nothing
                Else
                    SelectedDockContainerItem = TryCast(_items(value), DockContainerItem)
                End If
            End Set
        End Property

        Public Property SelectedDockContainerItem As DockContainerItem
            Get
                Return _selected
            End Get
            Set(value As DockContainerItem)
                If value IsNot Nothing AndAlso Not _items.Contains(value) Then Return
                If value Is _selected Then Return
                Dim old = _selected
                _selected = value
                UpdateTabs()
                Dim e As New DockTabChangeEventArgs(old, value)
                RaiseEvent DockTabChange(Me, e)
                If e.Cancel AndAlso _selected Is value Then
                    _selected = If(old IsNot Nothing AndAlso _items.Contains(old), old, Nothing)
                    UpdateTabs()
                End If
            End Set
        End Property

        ''' <summary>Closes a tab: asks DockTabClosing, then hides or removes the item.</summary>
        Public Sub CloseDockTab(item As DockContainerItem)
            If item Is Nothing OrElse Not _items.Contains(item) Then Return
            Dim e As New DockTabClosingEventArgs(item)
            RaiseEvent DockTabClosing(Me, e)
            Dim m = Manager
            If m IsNot Nothing Then m.OnDockTabClosing(Me, e)
            If e.Cancel Then Return
            If e.RemoveDockTab Then
                _items.Remove(item)
                If item.Control IsNot Nothing AndAlso Not item.Control.IsDisposed AndAlso item.Control.Parent Is Me Then Controls.Remove(item.Control)
            Else
                item.Visible = False
            End If
            RaiseEvent DockTabClosed(Me, e)
            If m IsNot Nothing Then m.OnDockTabClosed(Me, e)
        End Sub

        Public Sub RecalcLayout()
            RebuildItems()
            PerformLayout()
        End Sub

        ''' <summary>
        ''' BeginInit does nothing in this stub, and any work is deferred to EndInit and
        ''' OnHandleCreated.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildItems()
        End Sub

        ''' <summary>Puts a floating bar back into its dock site.</summary>
        Public Sub ReDock()
            ' This stub sets only BarState and Visible, so a bar outside a dock site stays where
            ' it is; in DotNetBar, ReDock moves a floating bar back into its dock site.
            BarState = eBarState.Docked
            Visible = True
        End Sub

        Private Sub CloseFromCaption()
            If IsDockContainer AndAlso _selected IsNot Nothing Then
                CloseDockTab(_selected)
                Return
            End If
            Dim e As New BarClosingEventArgs(Me)
            RaiseEvent BarClosing(Me, e)
            Dim m = Manager
            If m IsNot Nothing Then m.OnBarClosing(Me, e)
            If Not e.Cancel Then Visible = False
        End Sub

        Friend Sub OnTabVisibleChanged(item As DockContainerItem)
            If Not item.Visible AndAlso item Is _selected Then
                Dim next1 As DockContainerItem = Nothing
                For Each d In DockItems()
                    If d.Visible Then next1 = d : Exit For
                Next
                SelectedDockContainerItem = next1
            ElseIf item.Visible AndAlso (_selected Is Nothing OrElse Not _selected.Visible) Then
                SelectedDockContainerItem = item
            End If
            Dim anyVisible = DockItems().Any(Function(d) d.Visible)
            If anyVisible AndAlso Not _shown Then Visible = True
            If Not anyVisible AndAlso _shown AndAlso IsDockContainer Then Visible = False
            UpdateTabs()
        End Sub

        Friend ReadOnly Property Shown As Boolean
            Get
                Return _shown
            End Get
        End Property

        Protected Overrides Sub SetVisibleCore(value As Boolean)
            _shown = value
            MyBase.SetVisibleCore(value)
            Dim s = TryCast(Parent, DockSite)
            If s IsNot Nothing Then s.UpdateSiteVisibility()
        End Sub

        Friend Sub RebuildItems() Implements IItemHost.RebuildItems
            If _rebuilding Then
                _rebuildAgain = True
                Return
            End If
            _rebuilding = True
            Try
                Do
                    _rebuildAgain = False
                    RebuildOnce()
                Loop While _rebuildAgain
            Finally
                _rebuilding = False
            End Try
            PerformLayout()
        End Sub

        Private Sub RebuildOnce()
            _strip.Items.Clear()
            If IsDockContainer Then
                EnsureTabStrip()
                If _selected IsNot Nothing AndAlso Not _items.Contains(_selected) Then _selected = Nothing
                If _selected Is Nothing Then
                    For Each d In DockItems()
                        If d.Visible Then SelectedDockContainerItem = d : Exit For
                    Next
                End If
                UpdateTabs()
            Else
                For Each t In BaseItem.BuildToolItems(_items, False)
                    _strip.Items.Add(t)
                Next
                Rehost(_strip)
            End If
        End Sub

        ''' <summary>The tab strip is made when the bar first shows dock tabs, and added then (ControlAdded tells the owner).</summary>
        Private Sub EnsureTabStrip()
            If _tabs IsNot Nothing OrElse Not IsHandleCreated Then Return
            _tabs = New TabStrip
            AddHandler _tabs.SelectedTabChanged, Sub(s, e)
                                                     If _syncingTabs OrElse e.NewTab Is Nothing Then Return
                                                     SelectedDockContainerItem = TryCast(e.NewTab.Tag, DockContainerItem)
                                                 End Sub
            AddHandler _tabs.TabItemClose, Sub(s, e)
                                               If Not CanHide Then Return
                                               Dim d = TryCast(e.TabItem.Tag, DockContainerItem)
                                               If d IsNot Nothing Then CloseDockTab(d)
                                           End Sub
            Controls.Add(_tabs)
            UpdateTabs()
        End Sub

        Private Sub UpdateTabs()
            Dim docs = DockItems()
            If _tabs IsNot Nothing Then
                _syncingTabs = True
                Try
                    _tabs.Tabs.Clear()
                    Dim sel As TabItem = Nothing
                    For Each d In docs
                        Dim t As New TabItem
                        t.Name = d.Name
                        t.Text = d.Text
                        t.Image = d.Image
                        t.Tag = d
                        t.Visible = d.Visible
                        _tabs.Tabs.Add(t)
                        If d Is _selected Then sel = t
                    Next
                    _tabs.SetSelectedSilently(sel)
                Finally
                    _syncingTabs = False
                End Try
            End If
            For Each d In docs
                If d.Control Is Nothing OrElse d.Control.IsDisposed Then Continue For
                If d.Control.Parent IsNot Me Then Controls.Add(d.Control)
                d.Control.Visible = d Is _selected AndAlso d.Visible
            Next
            _captionText.Text = If(_selected IsNot Nothing, _selected.Text, Text)
            PerformLayout()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            RebuildItems()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim r = ClientRectangle
            If IsDockContainer Then
                _strip.Visible = False
                Dim captionOn = GrabHandleStyle = eGrabHandleStyle.Caption
                _caption.Visible = captionOn
                _captionClose.Visible = CanHide
                If captionOn Then
                    _caption.SetBounds(r.Left, r.Top, r.Width, 20)
                    r = New Rectangle(r.Left, r.Top + 20, r.Width, Math.Max(0, r.Height - 20))
                End If
                Dim visibleTabs = DockItems().Where(Function(d) d.Visible).Count
                Dim tabsOn = _tabs IsNot Nothing AndAlso (Not captionOn OrElse visibleTabs > 1)
                If _tabs IsNot Nothing Then _tabs.Visible = tabsOn
                If tabsOn Then
                    Dim h = Math.Max(_tabs.Font.Height + 10, 24)
                    If captionOn Then
                        _tabs.SetBounds(r.Left, r.Bottom - h, r.Width, h)
                        r = New Rectangle(r.Left, r.Top, r.Width, Math.Max(0, r.Height - h))
                    Else
                        _tabs.SetBounds(r.Left, r.Top, r.Width, h)
                        r = New Rectangle(r.Left, r.Top + h, r.Width, Math.Max(0, r.Height - h))
                    End If
                End If
                For Each d In DockItems()
                    If d.Control IsNot Nothing AndAlso d.Control.Parent Is Me Then
                        d.Control.Dock = DockStyle.None
                        d.Control.Bounds = r
                    End If
                Next
            Else
                _caption.Visible = False
                If _tabs IsNot Nothing Then _tabs.Visible = False
                _strip.Visible = True
                _strip.SetBounds(r.Left, r.Top, r.Width, r.Height)
            End If
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 25)
            End Get
        End Property
    End Class

    ''' <summary>Layout description of a dock site: how its bars are arranged.</summary>
    Public Class DocumentBaseContainer
    End Class

    Public Class DocumentBarContainer
        Inherits DocumentBaseContainer

        Public Property Bar As Bar
        Public Property Size As Size

        Public Sub New()
        End Sub

        Public Sub New(bar As Bar, width As Integer, height As Integer)
            Me.Bar = bar
            Size = New Size(width, height)
        End Sub
    End Class

    Public Class DocumentDockContainer
        Inherits DocumentBaseContainer

        Public Property Orientation As eOrientation
        Public ReadOnly Property Documents As New List(Of DocumentBaseContainer)

        Public Sub New()
        End Sub

        Public Sub New(documents As DocumentBaseContainer())
            Me.Documents.AddRange(documents)
        End Sub

        Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
            Me.Documents.AddRange(documents)
            Me.Orientation = orientation
        End Sub
    End Class

    ''' <summary>Docks bars into a dock site.</summary>
    Public Class DocumentDockUIManager
        Private ReadOnly _site As DockSite

        Friend Sub New(site As DockSite)
            _site = site
        End Sub

        ''' <summary>
        ''' Here the bar is only added as a child of the site and marked Docked, and the site's
        ''' DocumentDockContainer tree is left unchanged; DotNetBar's document manager also inserts
        ''' the bar into that layout tree.
        ''' </summary>
        Public Sub Dock(bar As Bar)
            If bar.Parent IsNot _site Then _site.Controls.Add(bar)
            bar.BarState = eBarState.Docked
            _site.PerformLayout()
        End Sub
    End Class

    ''' <summary>A docked area of a form that holds bars side by side or stacked.</summary>
    <ToolboxItem(False)> _
    Public Class DockSite
        Inherits Control

        Private _doc As DocumentDockContainer
        Private _splitter As Splitter

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Friend Property Manager As DotNetBarManager

        Private _fullExtent As Integer

        ''' <summary>
        ''' While every shown bar of a side site is set to auto-hide, the site shrinks to the bars'
        ''' caption row; it gets its size back when one of them stops hiding.
        ''' </summary>
        Friend Sub UpdateCollapsed()
            If Dock = DockStyle.Fill OrElse Dock = DockStyle.None Then Return
            Dim list = Bars()
            Dim collapse = list.Count > 0 AndAlso list.All(Function(b) b.AutoHide)
            Dim horizontal = Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom
            Dim extent = If(horizontal, Height, Width)
            ' Auto-hide in this stub only shrinks a side site to a 22-pixel strip while every
            ' shown bar hides; in DotNetBar, an auto-hidden bar slides out of the way and leaves a
            ' tab on the form's edge that pops it out again.
            If collapse AndAlso _fullExtent = 0 Then
                _fullExtent = extent
                If horizontal Then Height = 22 Else Width = 22
            ElseIf Not collapse AndAlso _fullExtent > 0 Then
                If horizontal Then Height = _fullExtent Else Width = _fullExtent
                _fullExtent = 0
            End If
        End Sub

        Public Property DocumentDockContainer As DocumentDockContainer
            Get
                Return _doc
            End Get
            Set(value As DocumentDockContainer)
                _doc = value
                PerformLayout()
            End Set
        End Property

        Public Function GetDocumentUIManager() As DocumentDockUIManager
            Return New DocumentDockUIManager(Me)
        End Function

        Private Function Bars() As List(Of Bar)
            Dim l As New List(Of Bar)
            For Each c As Control In Controls
                Dim b = TryCast(c, Bar)
                If b IsNot Nothing AndAlso b.Shown Then l.Add(b)
            Next
            Return l
        End Function

        ''' <summary>Hides the site while none of its bars is shown, so it takes no room.</summary>
        Friend Sub UpdateSiteVisibility()
            Dim any = Bars().Count > 0
            Dim hasBars = Controls.OfType(Of Bar)().Any()
            If hasBars AndAlso Dock <> DockStyle.Fill Then
                AddSplitter()
                Visible = any
                If _splitter IsNot Nothing Then _splitter.Visible = any
            End If
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is Bar Then UpdateSiteVisibility()
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If TypeOf e.Control Is Bar Then UpdateSiteVisibility()
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If _splitter IsNot Nothing Then AddSplitter()
        End Sub

        Protected Overrides Sub OnDockChanged(e As EventArgs)
            MyBase.OnDockChanged(e)
            If _splitter IsNot Nothing Then AddSplitter()
        End Sub

        ''' <summary>A side site with bars gets a splitter next to it so the user can resize it.</summary>
        Private Sub AddSplitter()
            If Parent Is Nothing OrElse Dock = DockStyle.None OrElse Dock = DockStyle.Fill OrElse Not Controls.OfType(Of Bar)().Any(Function(b) b.IsDockContainer) Then Return
            If _splitter Is Nothing Then
                _splitter = New Splitter
                _splitter.Width = 3
                _splitter.Height = 3
            End If
            _splitter.Dock = Dock
            If _splitter.Parent IsNot Parent Then
                Parent.Controls.Add(_splitter)
            End If
            Dim i = Parent.Controls.GetChildIndex(Me)
            Parent.Controls.SetChildIndex(_splitter, i)
            _splitter.Visible = Visible
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim list = Bars()
            If list.Count = 0 Then Return
            Dim vertical As Boolean
            If _doc IsNot Nothing AndAlso _doc.Documents.Count > 0 Then
                vertical = _doc.Orientation = eOrientation.Vertical
            Else
                vertical = Dock = DockStyle.Left OrElse Dock = DockStyle.Right
            End If
            ' In this stub, bars get equal shares of the site along one axis, and the Size of each
            ' DocumentBarContainer and any nested DocumentDockContainer are ignored; DotNetBar
            ' sizes and nests bars from that document tree.
            Dim r = ClientRectangle
            Dim n = list.Count
            For k = 0 To n - 1
                If vertical Then
                    Dim h = r.Height \ n
                    list(k).SetBounds(r.Left, r.Top + k * h, r.Width, If(k = n - 1, r.Height - k * h, h))
                Else
                    Dim w = r.Width \ n
                    list(k).SetBounds(r.Left + k * w, r.Top, If(k = n - 1, r.Width - k * w, w), r.Height)
                End If
            Next
        End Sub
    End Class

    ''' <summary>Keeps the dock sites of a form, their bars, the layout file and the bar events.</summary>
    Public Class DotNetBarManager
        Inherits Component

        Private _left, _right, _top, _bottom As DockSite

        Public Event DockTabClosing As DockTabClosingEventHandler
        Public Event DockTabClosed As DockTabClosingEventHandler
        Public Event BarClosing As BarClosingEventHandler
        Public Event AutoHideChanged As EventHandler
        ''' <summary>
        ''' This stub declares BarDock, BarUndock and BarTearOff but never raises them, because it
        ''' has no docking or tearing off by the user; DotNetBar raises them when a bar is docked,
        ''' undocked or torn off.
        ''' </summary>
        Public Event BarDock As EventHandler
        Public Event BarUndock As EventHandler
        Public Event BarTearOff As EventHandler

        Private Shared ReadOnly _all As New List(Of WeakReference)

        Public Sub New()
            SyncLock _all
                _all.RemoveAll(Function(w) Not w.IsAlive)
                _all.Add(New WeakReference(Me))
            End SyncLock
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        ''' <summary>True when a manager of the form lets the focused control have this key instead of the items.</summary>
        Friend Shared Function AutoDispatches(form As Form, key As Keys) As Boolean
            SyncLock _all
                For Each w In _all
                    Dim m = TryCast(w.Target, DotNetBarManager)
                    If m Is Nothing Then Continue For
                    Dim f = m.ParentForm
                    If f Is Nothing AndAlso m.ParentUserControl IsNot Nothing Then f = m.ParentUserControl.FindForm()
                    If f IsNot form Then Continue For
                    For Each s In m.AutoDispatchShortcuts
                        If CInt(s) = CInt(key) Then Return True
                    Next
                Next
            End SyncLock
            Return False
        End Function

        Public Property ParentForm As Form
        Public Property ParentUserControl As UserControl
        Public Property Style As eDotNetBarStyle
        Public Property LicenseKey As String = ""
        ''' <summary>
        ''' EnableFullSizeDock and SuspendLayout are only stored in this stub and change nothing,
        ''' while in DotNetBar the first affects how docked bars fill the form edges and the second
        ''' holds back the manager's layout.
        ''' </summary>
        Public Property EnableFullSizeDock As Boolean
        Public Property SuspendLayout As Boolean
        Public ReadOnly Property AutoDispatchShortcuts As New ShortcutsCollection
        Public Property ToolbarTopDockSite As DockSite
        Public Property ToolbarBottomDockSite As DockSite
        Public Property ToolbarLeftDockSite As DockSite
        Public Property ToolbarRightDockSite As DockSite

        Public Property LeftDockSite As DockSite
            Get
                Return _left
            End Get
            Set(value As DockSite)
                _left = Own(value)
            End Set
        End Property

        Public Property RightDockSite As DockSite
            Get
                Return _right
            End Get
            Set(value As DockSite)
                _right = Own(value)
            End Set
        End Property

        Public Property TopDockSite As DockSite
            Get
                Return _top
            End Get
            Set(value As DockSite)
                _top = Own(value)
            End Set
        End Property

        Public Property BottomDockSite As DockSite
            Get
                Return _bottom
            End Get
            Set(value As DockSite)
                _bottom = Own(value)
            End Set
        End Property

        Private Function Own(site As DockSite) As DockSite
            If site IsNot Nothing Then site.Manager = Me
            Return site
        End Function

        Private Function Sites() As DockSite()
            Return New DockSite() {_left, _right, _top, _bottom, ToolbarTopDockSite, ToolbarBottomDockSite, ToolbarLeftDockSite, ToolbarRightDockSite}
        End Function

        ''' <summary>All bars in the manager's dock sites.</summary>
        Public ReadOnly Property Bars As List(Of Bar)
            Get
                Dim l As New List(Of Bar)
                For Each s In Sites()
                    If s Is Nothing Then Continue For
                    For Each c As Control In s.Controls
                        Dim b = TryCast(c, Bar)
                        If b IsNot Nothing AndAlso Not l.Contains(b) Then l.Add(b)
                    Next
                Next
                Return l
            End Get
        End Property

        Friend Sub OnDockTabClosing(bar As Bar, e As DockTabClosingEventArgs)
            RaiseEvent DockTabClosing(bar, e)
        End Sub

        Friend Sub OnDockTabClosed(bar As Bar, e As DockTabClosingEventArgs)
            RaiseEvent DockTabClosed(bar, e)
        End Sub

        Friend Sub OnBarClosing(bar As Bar, e As BarClosingEventArgs)
            RaiseEvent BarClosing(bar, e)
        End Sub

        Friend Sub OnAutoHideChanged(bar As Bar)
            RaiseEvent AutoHideChanged(bar, EventArgs.Empty)
        End Sub

        ''' <summary>Writes which bars and tabs are shown, their sizes and selected tabs.</summary>
        Public Sub SaveLayout(fileName As String)
            ' This stub saves only bar and item visibility, bar size, auto-hide, the selected tab
            ' and site sizes, and not dock side or floating state, so LoadLayout cannot move a bar
            ' to another site as DotNetBar's layout files can.
            Dim doc As New XmlDocument
            Dim root = doc.AppendChild(doc.CreateElement("dotnetbarlayout"))
            For Each b In Bars
                Dim e = doc.CreateElement("bar")
                e.SetAttribute("name", b.Name)
                e.SetAttribute("visible", b.Shown.ToString)
                e.SetAttribute("width", b.Width.ToString)
                e.SetAttribute("height", b.Height.ToString)
                e.SetAttribute("autohide", b.AutoHide.ToString)
                e.SetAttribute("selected", If(b.SelectedDockContainerItem IsNot Nothing, b.SelectedDockContainerItem.Name, ""))
                For Each i In b.Items
                    Dim ie = doc.CreateElement("item")
                    ie.SetAttribute("name", i.Name)
                    ie.SetAttribute("visible", i.Visible.ToString)
                    e.AppendChild(ie)
                Next
                root.AppendChild(e)
            Next
            For Each s In Sites()
                If s Is Nothing Then Continue For
                Dim e = doc.CreateElement("site")
                e.SetAttribute("name", s.Name)
                e.SetAttribute("width", s.Width.ToString)
                e.SetAttribute("height", s.Height.ToString)
                root.AppendChild(e)
            Next
            doc.Save(fileName)
        End Sub

        ''' <summary>Reads a file written by SaveLayout and applies it to the bars of the same names.</summary>
        Public Sub LoadLayout(fileName As String)
            Dim doc As New XmlDocument
            doc.Load(fileName)
            Dim all = Bars
            For Each e As XmlElement In doc.DocumentElement.SelectNodes("bar")
                Dim b = all.FirstOrDefault(Function(x) x.Name = e.GetAttribute("name"))
                If b Is Nothing Then Continue For
                For Each ie As XmlElement In e.SelectNodes("item")
                    Dim i = b.Items(ie.GetAttribute("name"))
                    If i IsNot Nothing Then i.Visible = CBool(ie.GetAttribute("visible"))
                Next
                Dim sel = TryCast(b.Items(e.GetAttribute("selected")), DockContainerItem)
                If sel IsNot Nothing Then b.SelectedDockContainerItem = sel
                b.AutoHide = CBool(e.GetAttribute("autohide"))
                b.Visible = CBool(e.GetAttribute("visible"))
            Next
            For Each e As XmlElement In doc.DocumentElement.SelectNodes("site")
                Dim s = Sites().FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.Name = e.GetAttribute("name"))
                If s Is Nothing Then Continue For
                If s.Dock = DockStyle.Left OrElse s.Dock = DockStyle.Right Then s.Width = CInt(e.GetAttribute("width"))
                If s.Dock = DockStyle.Top OrElse s.Dock = DockStyle.Bottom Then s.Height = CInt(e.GetAttribute("height"))
            Next
        End Sub
    End Class

End Namespace
