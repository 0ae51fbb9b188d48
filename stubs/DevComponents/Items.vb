' Replacement for the DevComponents DotNetBar library: items (buttons, labels, check boxes, text and
' combo boxes, sliders, containers) shown as ToolStrip items by the bar that holds them.

Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    Friend Module HostHelper
        ''' <summary>
        ''' Hosts of controls are kept from finalization: Mono's finalizer would dispose the hosted
        ''' control on the finalizer thread. They are disposed with their strip instead.
        ''' </summary>
        Friend Function Keep(Of T)(x As T) As T
            GC.SuppressFinalize(x)
            Return x
        End Function

        ''' <summary>
        ''' Mono takes the control of a host out of its strip when the strip's items are cleared,
        ''' and does not give it back when the host is added to the same strip again.
        ''' </summary>
        Friend Sub Rehost(strip As ToolStrip)
            For Each h In strip.Items.OfType(Of ToolStripControlHost)()
                If h.Control.Parent Is Nothing AndAlso h.GetCurrentParent() Is strip Then strip.Controls.Add(h.Control)
            Next
        End Sub
    End Module

    ''' <summary>A small flat button that draws its image or text centred without padding.</summary>
    Friend Class SmallButton
        Inherits Button

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(If(ClientRectangle.Contains(PointToClient(MousePosition)), SystemColors.ControlLight, BackColor))
            If Image IsNot Nothing Then
                Dim sz = Math.Min(Math.Min(Image.Width, Width), Height)
                e.Graphics.DrawImage(Image, (Width - sz) \ 2, (Height - sz) \ 2, sz, sz)
            Else
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPadding)
            End If
        End Sub
    End Class

    ''' <summary>A control that shows items; it rebuilds its strip when its item tree changes.</summary>
    Friend Interface IItemHost
        Sub RebuildItems()
    End Interface

    ''' <summary>Items of a bar or the sub items of an item.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Private ReadOnly _owner As Object

        Public Sub New(owner As Object)
            _owner = owner
        End Sub

        Public Sub AddRange(items As BaseItem())
            For Each i In items
                MyBase.InsertItem(Count, i)
                Attach(i)
            Next
            Changed()
        End Sub

        Public Overloads Sub Add(item As BaseItem, insertPosition As Integer)
            If insertPosition < 0 OrElse insertPosition > Count Then insertPosition = Count
            Insert(insertPosition, item)
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As BaseItem
            Get
                For Each i In Me
                    If i.Name = name Then Return i
                Next
                Return Nothing
            End Get
        End Property

        Public Overloads Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Public Overloads Function IndexOf(name As String) As Integer
            For n = 0 To Count - 1
                If Me(n).Name = name Then Return n
            Next
            Return -1
        End Function

        Public Overloads Sub Remove(name As String)
            Dim i = Item(name)
            If i IsNot Nothing Then Remove(i)
        End Sub

        Public Overloads Sub Remove(index As Integer)
            RemoveAt(index)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            Attach(item)
            Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            Detach(Me(index))
            MyBase.SetItem(index, item)
            Attach(item)
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each i In Me
                Detach(i)
            Next
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Attach(item As BaseItem)
            If item Is Nothing Then Return
            item._parent = TryCast(_owner, BaseItem)
            item._host = TryCast(_owner, Control)
        End Sub

        Private Sub Detach(item As BaseItem)
            If item Is Nothing Then Return
            item._parent = Nothing
            item._host = Nothing
        End Sub

        Private Sub Changed()
            Dim b = TryCast(_owner, BaseItem)
            If b IsNot Nothing Then b.OnSubItemsChanged()
            Dim h = TryCast(_owner, IItemHost)
            If h IsNot Nothing Then h.RebuildItems()
        End Sub
    End Class

    ''' <summary>Base of all items. An item shows as one ToolStrip item of its host.</summary>
    <DesignTimeVisible(False), ToolboxItem(False)> _
    Public Class BaseItem
        Inherits Component

        Friend _parent As BaseItem
        Friend _host As Control
        Friend _tool As ToolStripItem
        Friend _toolInMenu As Boolean
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _tooltip As String = ""
        Private _subItems As SubItemsCollection

        Public Event Click As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event TextChanged As EventHandler
        Public Event ExpandChange As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(name As String, text As String)
            Me.Name = name
            _text = text
        End Sub

        Private Shared _lastId As Integer
        Private _disposed As Boolean

        ''' <summary>A number given to each item when it is made; later items have larger numbers.</summary>
        Public ReadOnly Property Id As Integer = Threading.Interlocked.Increment(_lastId)

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposed
            End Get
        End Property

        Protected Overrides Sub Dispose(disposing As Boolean)
            _disposed = True
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The control the item shows, for items that show one.</summary>
        Public Overridable Property Control As Control

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Category As String = ""
        Public Property Description As String = ""
        Public Property CanCustomize As Boolean = True
        Public Property Style As eDotNetBarStyle
        ''' <summary>
        ''' ItemAlignment and KeyTips are only stored here. An item keeps its place in the strip and
        ''' no key tips appear, unlike DotNetBar, where Far alignment moves an item to the far end
        ''' of its bar and key tips show in a ribbon.
        ''' </summary>
        Public Property ItemAlignment As eItemAlignment
        Public Property KeyTips As String = ""
        Public Property AccessibleName As String = ""
        Public Property AccessibleDescription As String = ""
        Public Property AccessibleRole As AccessibleRole
        Public Property Cursor As Cursor
        Public Property Stretch As Boolean
        Public Property ShowSubItems As Boolean = True

        Public ReadOnly Property Shortcuts As New ShortcutsCollection

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If value = _text Then Return
                _text = value
                UpdateTool()
                RaiseEvent TextChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                UpdateTool()
                OnVisibleChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                UpdateTool()
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return _tooltip
            End Get
            Set(value As String)
                _tooltip = If(value, "")
                UpdateTool()
            End Set
        End Property

        Private _beginGroup As Boolean
        Public Property BeginGroup As Boolean
            Get
                Return _beginGroup
            End Get
            Set(value As Boolean)
                If value = _beginGroup Then Return
                _beginGroup = value
                RebuildHost()
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                If _subItems Is Nothing Then _subItems = New SubItemsCollection(Me)
                Return _subItems
            End Get
        End Property

        Public ReadOnly Property Parent As BaseItem
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>The control that shows this item (the bar, ribbon bar or panel holding its top item).</summary>
        Public ReadOnly Property ContainerControl As Object
            Get
                Dim i As BaseItem = Me
                While i._parent IsNot Nothing
                    i = i._parent
                End While
                Return i._host
            End Get
        End Property

        ''' <summary>True while the item shows its sub items in a drop-down.</summary>
        Public Overridable Property Expanded As Boolean
            Get
                Dim d = TryCast(_tool, ToolStripDropDownItem)
                Return d IsNot Nothing AndAlso d.DropDown.Visible
            End Get
            Set(value As Boolean)
                Dim d = TryCast(_tool, ToolStripDropDownItem)
                If d Is Nothing Then Return
                If value Then d.ShowDropDown() Else d.HideDropDown()
            End Set
        End Property

        Public Sub Refresh()
            UpdateTool()
        End Sub

        ''' <summary>Runs the item's action as if the user clicked it.</summary>
        Friend Sub RaiseClick()
            OnClick()
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Function HasClickHandlers() As Boolean
            Return ClickEvent IsNot Nothing
        End Function

        Protected Sub RaiseMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Protected Sub RaiseMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        Protected Sub RaiseExpandChange()
            RaiseEvent ExpandChange(Me, EventArgs.Empty)
        End Sub

        Friend Overridable Sub OnVisibleChanged()
        End Sub

        Friend Overridable Sub OnSubItemsChanged()
            Dim d = TryCast(_tool, ToolStripDropDownItem)
            If d IsNot Nothing AndAlso (SubItems.Count > 0) = HasDropDownTool() Then
                FillDropDown(d)
            Else
                RebuildHost()
            End If
        End Sub

        Protected Overridable Function HasDropDownTool() As Boolean
            Return TypeOf _tool Is ToolStripDropDownItem
        End Function

        ''' <summary>Asks the control holding this item to rebuild its strip.</summary>
        Friend Sub RebuildHost()
            Dim h = TryCast(ContainerControl, IItemHost)
            If h IsNot Nothing Then h.RebuildItems()
        End Sub

        ''' <summary>Makes (or reuses) the ToolStrip item that shows this item.</summary>
        Friend Function GetToolItem(inMenu As Boolean) As ToolStripItem
            If _tool Is Nothing OrElse _toolInMenu <> inMenu OrElse Not ToolFits(_tool) Then
                _tool = CreateToolItem(inMenu)
                _toolInMenu = inMenu
                If _tool IsNot Nothing Then
                    AddHandler _tool.MouseDown, Sub(s, e) RaiseMouseDown(e)
                    AddHandler _tool.MouseUp, Sub(s, e) RaiseMouseUp(e)
                End If
            End If
            Dim d = TryCast(_tool, ToolStripDropDownItem)
            If d IsNot Nothing Then FillDropDown(d)
            UpdateTool()
            Return _tool
        End Function

        Protected Overridable Function ToolFits(t As ToolStripItem) As Boolean
            Return True
        End Function

        Protected Overridable Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Dim l As New ToolStripLabel
            Return l
        End Function

        Friend Sub FillDropDown(d As ToolStripDropDownItem)
            d.DropDownItems.Clear()
            For Each t In BuildToolItems(SubItems, True)
                d.DropDownItems.Add(t)
            Next
        End Sub

        ''' <summary>The ToolStrip items for a list of items; containers are laid out flat.</summary>
        Friend Shared Function BuildToolItems(items As IEnumerable(Of BaseItem), inMenu As Boolean) As List(Of ToolStripItem)
            Dim list As New List(Of ToolStripItem)
            For Each i In items
                If i Is Nothing Then Continue For
                If i.BeginGroup AndAlso list.Count > 0 Then
                    Dim sep As New ToolStripSeparator
                    sep.Visible = i.Visible
                    list.Add(sep)
                End If
                Dim c = TryCast(i, ItemContainer)
                If c IsNot Nothing Then
                    For Each t In BuildToolItems(c.SubItems, inMenu)
                        If Not c.Visible Then t.Visible = False
                        list.Add(t)
                    Next
                Else
                    Dim t = i.GetToolItem(inMenu)
                    If t IsNot Nothing Then list.Add(t)
                End If
            Next
            Return list
        End Function

        ''' <summary>Copies the item's values to its ToolStrip item.</summary>
        Friend Overridable Sub UpdateTool()
            If _tool Is Nothing Then Return
            _tool.Text = Text
            _tool.Enabled = Enabled
            _tool.Visible = Visible
            _tool.ToolTipText = If(Tooltip <> "", Tooltip, Nothing)
            _tool.Name = Name
        End Sub

        ''' <summary>Finds an item with the shortcut in this item and its sub items.</summary>
        Friend Function FindShortcut(key As Keys) As BaseItem
            For Each s In Shortcuts
                If CInt(s) = CInt(key) Then Return Me
            Next
            If _subItems IsNot Nothing Then
                For Each i In _subItems
                    Dim f = i.FindShortcut(key)
                    If f IsNot Nothing Then Return f
                Next
            End If
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A button; with sub items it opens a drop-down.</summary>
    Public Class ButtonItem
        Inherits BaseItem
        Implements ICommandSource

        Private _checked As Boolean
        Private _image As Image

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        Public Property AutoCheckOnClick As Boolean
        Public Property ButtonStyle As eButtonStyle
        Public Property ImagePosition As eImagePosition
        Public Property ColorTable As eButtonColor
        ''' <summary>
        ''' FontBold, FontUnderline, the hot-tracking font and colour settings, ForeColor,
        ''' ColorTable, Shape and the image paddings are only stored in this stub, and nothing reads
        ''' them. They change nothing on screen, unlike DotNetBar, which draws its buttons with
        ''' them.
        ''' </summary>
        Public Property FontBold As Boolean
        Public Property FontUnderline As Boolean
        Public Property HotFontBold As Boolean
        Public Property HotFontUnderline As Boolean
        Public Property ForeColor As Color = Color.Empty
        Public Property HotForeColor As Color = Color.Empty
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public Property ImageFixedSize As Size
        Public Property ImagePaddingHorizontal As Integer
        Public Property ImagePaddingVertical As Integer
        Public Property OptionGroup As String = ""
        Public Property Shape As RoundRectangleShapeDescriptor
        Public Property SubItemsExpandWidth As Integer
        Public Property Command As Command Implements ICommandSource.Command
        Public Property CommandParameter As Object Implements ICommandSource.CommandParameter

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If value = _checked Then Return
                _checked = value
                ' The group is the parent's sub items, or the items of the panel that holds the button.
                Dim group As IEnumerable(Of BaseItem) = If(Parent IsNot Nothing, Parent.SubItems, If(TypeOf _host Is ItemPanel, DirectCast(_host, ItemPanel).Items, Nothing))
                If value AndAlso OptionGroup <> "" AndAlso group IsNot Nothing Then
                    For Each i In group
                        Dim b = TryCast(i, ButtonItem)
                        If b IsNot Nothing AndAlso b IsNot Me AndAlso b.OptionGroup = OptionGroup Then b.Checked = False
                    Next
                End If
                ' A checked navigation button shows its panel in the navigation pane.
                Dim bar = TryCast(If(Parent Is Nothing, Nothing, Parent._host), NavigationBar)
                If value AndAlso bar IsNot Nothing AndAlso bar.Owner IsNot Nothing Then bar.Owner.SelectPanelOf(Me)
                UpdateTool()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                UpdateTool()
            End Set
        End Property

        Protected Overrides Sub OnClick()
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick()
            If Command IsNot Nothing Then Command.Execute(Me)
        End Sub

        ''' <summary>A button with sub items is a split button when it has a Click handler (added in code after the form was built too).</summary>
        Protected Overrides Function ToolFits(t As ToolStripItem) As Boolean
            Return (SubItems.Count > 0) = (TypeOf t Is ToolStripDropDownItem) AndAlso (TypeOf t Is ToolStripSplitButton) = (SubItems.Count > 0 AndAlso HasClickHandlers()) OrElse TypeOf t Is ToolStripMenuItem
        End Function

        Protected Overrides Function HasDropDownTool() As Boolean
            Return TypeOf _tool Is ToolStripDropDownItem AndAlso (TypeOf _tool IsNot ToolStripMenuItem OrElse SubItems.Count > 0)
        End Function

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Dim t As ToolStripItem
            If inMenu Then
                t = New ToolStripMenuItem
                AddHandler t.Click, Sub(s, e)
                                        If SubItems.Count = 0 Then RaiseClick()
                                    End Sub
            ElseIf SubItems.Count > 0 Then
                If HasClickHandlers() Then
                    Dim sb As New ToolStripSplitButton
                    AddHandler sb.ButtonClick, Sub(s, e) RaiseClick()
                    t = sb
                Else
                    Dim db As New ToolStripDropDownButton
                    AddHandler db.DropDownOpened, Sub(s, e) RaiseExpandChange()
                    AddHandler db.DropDownClosed, Sub(s, e) RaiseExpandChange()
                    t = db
                End If
            Else
                t = New ToolStripButton
                AddHandler t.Click, Sub(s, e) RaiseClick()
            End If
            Return t
        End Function

        Friend Overrides Sub UpdateTool()
            MyBase.UpdateTool()
            If _tool Is Nothing Then Return
            _tool.Image = _image
            If _image Is Nothing Then
                _tool.DisplayStyle = ToolStripItemDisplayStyle.Text
            ElseIf _toolInMenu OrElse ButtonStyle = eButtonStyle.ImageAndText OrElse TypeOf ContainerControl Is RibbonBar OrElse String.IsNullOrEmpty(Text) Then
                _tool.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                _tool.DisplayStyle = ToolStripItemDisplayStyle.Image
                If String.IsNullOrEmpty(Tooltip) Then _tool.ToolTipText = Text
            End If
            ' A blank placeholder image would leave the item unseen: it shows its tooltip or text.
            If (_tool.DisplayStyle = ToolStripItemDisplayStyle.Image OrElse Text = "") AndAlso IsBlank(_image) Then
                _tool.DisplayStyle = ToolStripItemDisplayStyle.Text
                _tool.Text = If(Tooltip <> "", Tooltip, Text)
            End If
            _tool.TextImageRelation = If(ImagePosition = eImagePosition.Top, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
            _tool.ImageScaling = If(ImagePosition = eImagePosition.Top, ToolStripItemImageScaling.None, ToolStripItemImageScaling.SizeToFit)
            Dim b = TryCast(_tool, ToolStripButton)
            If b IsNot Nothing Then b.Checked = _checked
            Dim m = TryCast(_tool, ToolStripMenuItem)
            If m IsNot Nothing Then
                m.Checked = _checked
                If Shortcuts.Count > 0 Then m.ShortcutKeyDisplayString = New KeysConverter().ConvertToString(CType(CInt(Shortcuts(0)), Keys))
            End If
        End Sub
    End Class

    Friend Module BlankImages
        Private ReadOnly _known As New Runtime.CompilerServices.ConditionalWeakTable(Of Image, Object)

        ''' <summary>True for a bitmap of one colour only, such as the blank placeholders of the resources.</summary>
        Friend Function IsBlank(img As Image) As Boolean
            Dim b = TryCast(img, Bitmap)
            If b Is Nothing Then Return False
            Return CBool(_known.GetValue(b, Function(x)
                                                   Dim first = b.GetPixel(0, 0)
                                                   For y = 0 To b.Height - 1
                                                       For x1 = 0 To b.Width - 1
                                                           If b.GetPixel(x1, y) <> first Then Return False
                                                       Next
                                                   Next
                                                   Return True
                                               End Function))
        End Function
    End Module

    ''' <summary>The application button of a ribbon; its sub items form the application menu.</summary>
    Public Class Office2007StartButton
        Inherits ButtonItem

        Public Event DoubleClick As EventHandler

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Dim db As New ToolStripDropDownButton
            AddHandler db.DoubleClick, Sub(s, e) RaiseEvent DoubleClick(Me, e)
            db.DoubleClickEnabled = True
            Return db
        End Function

        Protected Overrides Function ToolFits(t As ToolStripItem) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>A button that opens a colour choice.</summary>
    Public Class ColorPickerDropDown
        Inherits ButtonItem

        Private _color As Color = Color.Empty

        Public Event SelectedColorChanged As EventHandler
        Public Event ColorPreview As ColorPreviewEventHandler

        Public Property SelectedColor As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                If value = _color Then Return
                _color = value
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' In this stub a click opens the modal ColorDialog, and ColorPreview is raised only once,
        ''' with the chosen colour, after OK. DotNetBar's picker instead drops down its own colour
        ''' palette and raises ColorPreview while the pointer moves over the colours.
        ''' </summary>
        Protected Overrides Sub OnClick()
            Using d As New ColorDialog
                d.Color = _color
                RaiseExpandChange()
                If d.ShowDialog() = DialogResult.OK Then
                    RaiseEvent ColorPreview(Me, New ColorPreviewEventArgs(d.Color))
                    SelectedColor = d.Color
                End If
                RaiseExpandChange()
            End Using
            MyBase.OnClick()
        End Sub
    End Class

    ''' <summary>The customise entry of the quick access toolbar.</summary>
    Public Class QatCustomizeItem
        Inherits BaseItem

        ''' <summary>
        ''' No ToolStrip item is made, and BuildToolItems skips a Nothing result. The customise
        ''' entry therefore shows nothing and opens no customise menu, unlike DotNetBar's quick
        ''' access toolbar, which shows one.
        ''' </summary>
        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return Nothing
        End Function
    End Class

    ''' <summary>A check box or radio button item.</summary>
    Public Class CheckBoxItem
        Inherits BaseItem

        Private _checked As Boolean
        Private _box As CheckBox

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        Public Property CheckBoxStyle As eCheckBoxStyle

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If value = _checked Then Return
                _checked = value
                If value AndAlso CheckBoxStyle = eCheckBoxStyle.RadioButton Then
                    Dim siblings As IEnumerable(Of BaseItem) = Nothing
                    If Parent IsNot Nothing Then siblings = Parent.SubItems
                    If siblings IsNot Nothing Then
                        For Each i In siblings
                            Dim c = TryCast(i, CheckBoxItem)
                            If c IsNot Nothing AndAlso c IsNot Me AndAlso c.CheckBoxStyle = eCheckBoxStyle.RadioButton Then c.Checked = False
                        Next
                    End If
                End If
                UpdateTool()
            End Set
        End Property

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            If inMenu Then
                Dim m As New ToolStripMenuItem
                AddHandler m.Click, Sub(s, e)
                                        If CheckBoxStyle = eCheckBoxStyle.RadioButton Then Checked = True Else Checked = Not Checked
                                        RaiseClick()
                                    End Sub
                Return m
            End If
            _box = New CheckBox
            _box.AutoSize = True
            _box.BackColor = Color.Transparent
            AddHandler _box.Click, Sub(s, e)
                                       If CheckBoxStyle = eCheckBoxStyle.RadioButton Then Checked = True Else Checked = Not Checked
                                       _box.Checked = _checked
                                       RaiseClick()
                                   End Sub
            _box.AutoCheck = False
            Return Keep(New ToolStripControlHost(_box))
        End Function

        Friend Overrides Sub UpdateTool()
            MyBase.UpdateTool()
            Dim m = TryCast(_tool, ToolStripMenuItem)
            If m IsNot Nothing Then m.Checked = _checked
            If _box IsNot Nothing AndAlso _tool IsNot Nothing AndAlso Not _toolInMenu Then
                _box.Text = Text
                _box.Checked = _checked
            End If
        End Sub
    End Class

    ''' <summary>A text label item.</summary>
    Public Class LabelItem
        Inherits BaseItem

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        ''' <summary>
        ''' Of these look settings, UpdateTool copies only Font, ForeColor and Image to the
        ''' ToolStrip label. BackColor, the border side and type, the line colour, the alignment and
        ''' the paddings are kept but never drawn, unlike DotNetBar, which paints the label with
        ''' them.
        ''' </summary>
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Font As Font
        Public Property BorderSide As eBorderSide
        Public Property BorderType As eBorderType
        Public Property SingleLineColor As Color = Color.Empty
        Public Property TextAlignment As StringAlignment
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property Image As Image

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return New ToolStripLabel
        End Function

        Friend Overrides Sub UpdateTool()
            MyBase.UpdateTool()
            If _tool Is Nothing Then Return
            If Font IsNot Nothing Then _tool.Font = Font
            If Not ForeColor.IsEmpty Then _tool.ForeColor = ForeColor
            _tool.Image = Image
        End Sub
    End Class

    ''' <summary>Groups items; they are shown in line inside the holding bar or menu.</summary>
    Public Class ItemContainer
        Inherits BaseItem

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Orientation, multi-line wrapping, spacing, alignment and minimum size are stored only.
        ''' BuildToolItems flattens the container's sub items into the holding strip in order, so a
        ''' vertical or multi-line container still shows its items in one run, unlike DotNetBar,
        ''' which lays out the container itself.
        ''' </summary>
        Public Property LayoutOrientation As eOrientation
        Public Property MultiLine As Boolean
        Public Property ItemSpacing As Integer
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property MinimumSize As Size
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property TitleStyle As New ElementStyle

        Friend Overrides Sub OnVisibleChanged()
            RebuildHost()
        End Sub

        Friend Overrides Sub OnSubItemsChanged()
            RebuildHost()
        End Sub

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return Nothing
        End Function
    End Class

    ''' <summary>Hosts any control as an item.</summary>
    Public Class ControlContainerItem
        Inherits BaseItem

        Private _control As Control

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Property AllowItemResize As Boolean
        Public Property MenuVisibility As eMenuVisibility

        Public Overrides Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                _tool = Nothing
                RebuildHost()
            End Set
        End Property

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            If _control Is Nothing Then Return New ToolStripLabel
            Return Keep(New ToolStripControlHost(_control))
        End Function

        Friend Overrides Sub UpdateTool()
            If _tool Is Nothing Then Return
            _tool.Enabled = Enabled
            _tool.Visible = Visible
        End Sub
    End Class

    ''' <summary>A text box item.</summary>
    Public Class TextBoxItem
        Inherits BaseItem

        Private ReadOnly _box As SizedTextBox = Keep(New SizedTextBox)
        Private _updating As Boolean

        ''' <summary>
        ''' A plain text box in a host: Mono's strip text box fails on the pointer and on painting
        ''' outside a strip, where an item panel shows it. In a strip it keeps its own width.
        ''' </summary>
        Private Class SizedTextBox
            Inherits ToolStripControlHost

            Public Sub New()
                MyBase.New(New TextBox)
            End Sub

            Public ReadOnly Property TextBox As TextBox
                Get
                    Return DirectCast(Control, TextBox)
                End Get
            End Property

            Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
                Return New Size(Width, MyBase.GetPreferredSize(constrainingSize).Height)
            End Function
        End Class

        Public Shadows Event TextChanged As EventHandler
        Public Event InputTextChanged As TextBoxItemChangeEventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New()
            AddHandler _box.TextBox.TextChanged, Sub(s, e)
                                                     If _updating Then Return
                                                     _updating = True
                                                     MyBase.Text = _box.Text
                                                     _updating = False
                                                     RaiseEvent InputTextChanged(Me)
                                                     RaiseEvent TextChanged(Me, EventArgs.Empty)
                                                 End Sub
            AddHandler _box.KeyDown, Sub(s, e) RaiseEvent KeyDown(Me, e)
            AddHandler _box.KeyPress, Sub(s, e) RaiseEvent KeyPress(Me, e)
            AddHandler _box.TextBox.Click, Sub(s, e) RaiseClick()
        End Sub

        Public Sub New(name As String)
            Me.New()
            Me.Name = name
        End Sub

        ''' <summary>
        ''' Caption and the watermark settings are stored, but nothing in this item draws them. An
        ''' empty box stays blank, unlike DotNetBar, which shows the watermark text in an empty text
        ''' box item.
        ''' </summary>
        Public Property AlwaysShowCaption As Boolean
        Public Property Caption As String = ""
        Public Property WatermarkBehavior As eWatermarkBehavior
        Public Property WatermarkColor As Color
        Public Property WatermarkFont As Font
        Public Property WatermarkText As String = ""

        ''' <summary>The text box control of the item.</summary>
        Public ReadOnly Property TextBox As TextBox
            Get
                Return _box.TextBox
            End Get
        End Property

        Public Property TextBoxWidth As Integer
            Get
                Return _box.Width
            End Get
            Set(value As Integer)
                _box.AutoSize = False
                _box.Width = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _box.TextBox.MaxLength
            End Get
            Set(value As Integer)
                _box.TextBox.MaxLength = value
            End Set
        End Property

        Public Property UseSystemPasswordChar As Boolean
            Get
                Return _box.TextBox.UseSystemPasswordChar
            End Get
            Set(value As Boolean)
                _box.TextBox.UseSystemPasswordChar = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return _box.TextBox.SelectionLength
            End Get
            Set(value As Integer)
                _box.TextBox.SelectionLength = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return _box.Text
            End Get
            Set(value As String)
                _box.Text = value
            End Set
        End Property

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return _box
        End Function

        Friend Overrides Sub UpdateTool()
            _box.Enabled = Enabled
            _box.Visible = Visible
            _box.ToolTipText = Tooltip
            _box.Name = Name
        End Sub
    End Class

    ''' <summary>A combo box item.</summary>
    Public Class ComboBoxItem
        Inherits BaseItem

        Private ReadOnly _combo As ToolStripComboBox = Keep(New ToolStripComboBox)

        Public Event SelectedIndexChanged As EventHandler
        Public Shadows Event TextChanged As EventHandler

        Public Sub New()
            _combo.DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler _combo.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(Me, e)
            AddHandler _combo.TextChanged, Sub(s, e) RaiseEvent TextChanged(Me, e)
        End Sub

        Public Sub New(name As String)
            Me.New()
            Me.Name = name
        End Sub

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _combo.Items
            End Get
        End Property

        Public Property ComboWidth As Integer
            Get
                Return _combo.Width
            End Get
            Set(value As Integer)
                _combo.AutoSize = False
                _combo.Width = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return _combo.DropDownHeight
            End Get
            Set(value As Integer)
                _combo.DropDownHeight = value
            End Set
        End Property

        Public Property DropDownWidth As Integer
            Get
                Return _combo.DropDownWidth
            End Get
            Set(value As Integer)
                _combo.DropDownWidth = value
            End Set
        End Property

        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return _combo.DropDownStyle
            End Get
            Set(value As ComboBoxStyle)
                _combo.DropDownStyle = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _combo.SelectedIndex
            End Get
            Set(value As Integer)
                _combo.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return _combo.SelectedItem
            End Get
            Set(value As Object)
                _combo.SelectedItem = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return _combo.Text
            End Get
            Set(value As String)
                _combo.Text = value
            End Set
        End Property

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return _combo
        End Function

        Friend Overrides Sub UpdateTool()
            _combo.Enabled = Enabled
            _combo.Visible = Visible
            _combo.ToolTipText = Tooltip
            _combo.Name = Name
        End Sub
    End Class

    ''' <summary>A slider item with an optional label.</summary>
    Public Class SliderItem
        Inherits BaseItem

        Private ReadOnly _bar As New TrackBar
        Private ReadOnly _tsHost As ToolStripControlHost

        Public Event ValueChanged As EventHandler

        Public Sub New()
            _bar.AutoSize = False
            _bar.Height = 24
            _bar.Width = 100
            _bar.TickStyle = TickStyle.None
            _bar.Maximum = 100
            _tsHost = Keep(New ToolStripControlHost(_bar))
            AddHandler _bar.ValueChanged, Sub(s, e) RaiseEvent ValueChanged(Me, e)
        End Sub

        ''' <summary>
        ''' LabelVisible is never read, and no label is made. The item's Text appears only as the
        ''' tooltip when no Tooltip is set, unlike DotNetBar, which can show the text as a label
        ''' beside the slider.
        ''' </summary>
        Public Property LabelVisible As Boolean = True

        Public Property Maximum As Integer
            Get
                Return _bar.Maximum
            End Get
            Set(value As Integer)
                _bar.Maximum = value
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return _bar.Value
            End Get
            Set(value As Integer)
                _bar.Value = Math.Max(_bar.Minimum, Math.Min(_bar.Maximum, value))
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _bar.Width
            End Get
            Set(value As Integer)
                _bar.Width = value
            End Set
        End Property

        Protected Overrides Function CreateToolItem(inMenu As Boolean) As ToolStripItem
            Return _tsHost
        End Function

        Friend Overrides Sub UpdateTool()
            _tsHost.Enabled = Enabled
            _tsHost.Visible = Visible
            _tsHost.ToolTipText = If(Tooltip <> "", Tooltip, Text)
        End Sub
    End Class

    ''' <summary>A command that items can share.</summary>
    Public Interface ICommandSource
        Property Command As Command
        Property CommandParameter As Object
    End Interface

    Public Class Command
        Inherits Component

        Public Event Executed As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub Execute(source As Object)
            RaiseEvent Executed(source, EventArgs.Empty)
        End Sub
    End Class

End Namespace
