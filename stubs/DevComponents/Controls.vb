' Replacement for the DevComponents DotNetBar library: the DotNetBar.Controls namespace (text, combo and
' check boxes, grid, list view, group panel) built on the matching WinForms controls.

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>Settings of a button shown at the right end of a text box.</summary>
    Public Class InputButtonSettings
        Friend ReadOnly Button As New SmallButton
        Private ReadOnly _owner As TextBoxX
        Private _visible As Boolean

        Friend Sub New(owner As TextBoxX, text As String)
            _owner = owner
            Button.Text = text
            Button.Visible = False
            Button.Cursor = Cursors.Default
            Button.FlatStyle = FlatStyle.Flat
            Button.FlatAppearance.BorderSize = 0
            Button.ImageAlign = ContentAlignment.MiddleCenter
            Button.TabStop = False
            Button.Padding = Padding.Empty
            Button.BackColor = SystemColors.Control
            Button.TextAlign = ContentAlignment.MiddleCenter
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                _owner.PlaceButtons()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return Button.Image
            End Get
            Set(value As Image)
                Button.Image = value
                If value IsNot Nothing Then Button.Text = ""
            End Set
        End Property

        Public Property Text As String
            Get
                Return Button.Text
            End Get
            Set(value As String)
                Button.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return Button.Enabled
            End Get
            Set(value As Boolean)
                Button.Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A text box with optional watermark text and buttons at its right end. The buttons sit on the
    ''' text box's parent, over the box's right edge, and follow the box.
    ''' </summary>
    Public Class TextBoxX
        Inherits TextBox

        Private _watermark As String = ""
        Private _buttonParent As Control

        Public Event ButtonCustomClick As EventHandler
        Public Event ButtonCustom2Click As EventHandler

        Public Sub New()
            ButtonCustom = New InputButtonSettings(Me, "...")
            ButtonCustom2 = New InputButtonSettings(Me, "...")
            AddHandler ButtonCustom.Button.Click, Sub(s, e) RaiseEvent ButtonCustomClick(Me, e)
            AddHandler ButtonCustom2.Button.Click, Sub(s, e) RaiseEvent ButtonCustom2Click(Me, e)
        End Sub

        Public ReadOnly Property ButtonCustom As InputButtonSettings
        Public ReadOnly Property ButtonCustom2 As InputButtonSettings
        Public ReadOnly Property Border As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property FlatStyle As FlatStyle
        Public Property WatermarkBehavior As eWatermarkBehavior
        Public Property WatermarkColor As Color = SystemColors.GrayText
        Public Property WatermarkFont As Font

        Public Property WatermarkText As String
            Get
                Return _watermark
            End Get
            Set(value As String)
                _watermark = If(value, "")
                Invalidate()
            End Set
        End Property

        Protected Overridable Function Buttons() As IEnumerable(Of InputButtonSettings)
            Return New InputButtonSettings() {ButtonCustom, ButtonCustom2}
        End Function

        ''' <summary>Puts the shown buttons over the right end of the box, from right to left.</summary>
        Friend Sub PlaceButtons()
            Dim list = Buttons().Where(Function(b) b IsNot Nothing).ToList()
            If _buttonParent IsNot Parent Then
                For Each b In list
                    If _buttonParent IsNot Nothing Then _buttonParent.Controls.Remove(b.Button)
                    If Parent IsNot Nothing Then Parent.Controls.Add(b.Button)
                Next
                _buttonParent = Parent
            End If
            Dim x = Right - 2
            For Each b In list
                Dim show = b.Visible AndAlso Visible AndAlso Parent IsNot Nothing
                b.Button.Visible = show
                If Not show Then Continue For
                Dim h = Math.Max(4, Height - 4)
                Dim w = Math.Max(h, 20)
                x -= w
                b.Button.SetBounds(x, Top + 2, w, h)
                b.Button.Anchor = Anchor
                b.Button.BringToFront()
            Next
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnLocationChanged(e As EventArgs)
            MyBase.OnLocationChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            ' WM_PAINT: draw the watermark over an empty box.
            If m.Msg = &HF AndAlso _watermark <> "" AndAlso TextLength = 0 AndAlso (Not Focused OrElse WatermarkBehavior = eWatermarkBehavior.HideNonEmpty) Then
                Using g = CreateGraphics()
                    TextRenderer.DrawText(g, _watermark, If(WatermarkFont, Font), New Point(1, 1), WatermarkColor)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A text box with a drop-down button that shows a control under it.</summary>
    Public Class TextBoxDropDown
        Inherits TextBoxX

        Private _host As ToolStripDropDown

        Public Sub New()
            ButtonDropDown = New InputButtonSettings(Me, "v")
            AddHandler ButtonDropDown.Button.Click, Sub(s, e) ShowDropDown()
        End Sub

        Public ReadOnly Property ButtonDropDown As InputButtonSettings
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property DropDownControl As Control

        Protected Overrides Function Buttons() As IEnumerable(Of InputButtonSettings)
            Return New InputButtonSettings() {ButtonDropDown, ButtonCustom, ButtonCustom2}
        End Function

        ''' <summary>Shows the drop-down control under the box.</summary>
        Public Sub ShowDropDown()
            If DropDownControl Is Nothing Then Return
            If _host Is Nothing Then
                _host = New ToolStripDropDown
                _host.Items.Add(Keep(New ToolStripControlHost(DropDownControl)))
            End If
            _host.Show(Me, New Point(0, Height))
        End Sub

   End Class

    ''' <summary>A combo box with a watermark; its items may be ComboItems.</summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        Public Sub New()
        End Sub

        Public Property Style As eDotNetBarStyle
        Public Property WatermarkText As String = ""
        Public Property WatermarkBehavior As eWatermarkBehavior
        Public ReadOnly Property Border As New ElementStyle

        ''' <summary>An owner-drawn box draws its items' text itself.</summary>
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                Dim r = New Rectangle(e.Bounds.Left + 2, e.Bounds.Top, e.Bounds.Width - 2, e.Bounds.Height)
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, r, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>
        ''' Items put in by a DropDown handler are shown: Mono sizes the list before it raises
        ''' DropDown, so a list whose items the handler changed is opened once more.
        ''' </summary>
        Protected Overrides Sub OnDropDown(e As EventArgs)
            Dim count As Integer = Items.Count
            MyBase.OnDropDown(e)
            If Items.Count <> count Then BeginInvoke(Sub()
                                                         DroppedDown = False
                                                         DroppedDown = True
                                                     End Sub)
        End Sub
    End Class

    ''' <summary>A check box or radio button.</summary>
    Public Class CheckBoxX
        Inherits CheckBox

        Public Sub New()
        End Sub

        Public Property Style As eDotNetBarStyle
        Public Property CheckBoxStyle As eCheckBoxStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        ''' <summary>The value of the check box: True when checked, False when not; the designer's text values are "Y" (checked) and "N".</summary>
        Public Property CheckValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                If TypeOf value Is String AndAlso (CStr(value) = "Y" OrElse CStr(value) = "N") Then
                    Checked = CStr(value) = "Y"
                Else
                    Checked = value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CBool(value)
                End If
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            ' A radio style box stays checked when clicked again and unchecks its siblings.
            If CheckBoxStyle = eCheckBoxStyle.RadioButton Then
                Checked = True
                If Parent IsNot Nothing Then
                    For Each c As Control In Parent.Controls
                        Dim x = TryCast(c, CheckBoxX)
                        If x IsNot Nothing AndAlso x IsNot Me AndAlso x.CheckBoxStyle = eCheckBoxStyle.RadioButton Then x.Checked = False
                    Next
                End If
                OnClickNoToggle(e)
                Return
            End If
            MyBase.OnClick(e)
        End Sub

        Private Sub OnClickNoToggle(e As EventArgs)
            Dim ac = AutoCheck
            AutoCheck = False
            MyBase.OnClick(e)
            AutoCheck = ac
        End Sub
    End Class

    Public Class DataGridViewX
        Inherits DataGridView

        Public Sub New()
        End Sub

    End Class

    Public Class ListViewEx
        Inherits ListView

        Public Sub New()
        End Sub

        Public ReadOnly Property Border As New ElementStyle
    End Class

    ''' <summary>A panel with a caption (its Text) drawn at the top.</summary>
    ''' <summary>
    ''' A panel with a caption in its frame. As in DotNetBar, the controls put on it lie in the area
    ''' below the caption: they are held by an inner panel that fills the frame.
    ''' </summary>
    Public Class GroupPanel
        Inherits Panel

        Private ReadOnly _inner As New Panel

        Public Sub New()
            Padding = New Padding(3, 20, 3, 3)
            _inner.Dock = DockStyle.Fill
            _inner.BackColor = Color.Transparent
            Controls.Add(_inner)
        End Sub

        Protected Overrides Function CreateControlsInstance() As ControlCollection
            Return New InnerControls(Me)
        End Function

        ''' <summary>Puts every control but the inner panel into the inner panel.</summary>
        Private Class InnerControls
            Inherits ControlCollection

            Private ReadOnly _panel As GroupPanel

            Public Sub New(owner As GroupPanel)
                MyBase.New(owner)
                _panel = owner
            End Sub

            Public Overrides Sub Add(value As Control)
                If _panel._inner Is Nothing OrElse value Is _panel._inner Then MyBase.Add(value) Else _panel._inner.Controls.Add(value)
            End Sub
        End Class

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle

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
            Dim r = ClientRectangle
            r.Inflate(-1, -1)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, New Rectangle(r.Left, r.Top + 8, r.Width - 1, r.Height - 9))
            If Not String.IsNullOrEmpty(Text) Then
                Dim sz = TextRenderer.MeasureText(Text, Font)
                Using b As New SolidBrush(BackColor)
                    e.Graphics.FillRectangle(b, 8, 0, sz.Width + 4, sz.Height)
                End Using
                TextRenderer.DrawText(e.Graphics, Text, Font, New Point(10, 0), ForeColor)
            End If
        End Sub
    End Class

    Public Class RichTextBoxEx
        Inherits RichTextBox

        Public Sub New()
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
    End Class

End Namespace
