' Replacement for the DevComponents DotNetBar library: the DotNetBar.Controls namespace (text, combo and
' check boxes, grid, list view, group panel) built on the matching WinForms controls.

Imports DevComponents.DotNetBar

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>Settings of a button shown inside a text box.</summary>
    Public Class InputButtonSettings
        Private ReadOnly _button As Button

        Friend Sub New(button As Button)
            _button = button
        End Sub

        Public Property Visible As Boolean
            Get
                Return _button.Visible
            End Get
            Set(value As Boolean)
                _button.Visible = value
                If _button.Parent IsNot Nothing Then _button.Parent.PerformLayout()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _button.Image
            End Get
            Set(value As Image)
                _button.Image = value
                If value IsNot Nothing Then _button.Text = ""
            End Set
        End Property

        Public Property Text As String
            Get
                Return _button.Text
            End Get
            Set(value As String)
                _button.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _button.Enabled
            End Get
            Set(value As Boolean)
                _button.Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>A text box with optional watermark text and up to two buttons at its right edge.</summary>
    Public Class TextBoxX
        Inherits TextBox

        Private ReadOnly _b1 As New Button
        Private ReadOnly _b2 As New Button
        Private _watermark As String = ""

        Public Event ButtonCustomClick As EventHandler
        Public Event ButtonCustom2Click As EventHandler

        Public Sub New()
            For Each b In New Button() {_b1, _b2}
                b.Visible = False
                b.Text = "..."
                b.Cursor = Cursors.Default
                b.FlatStyle = FlatStyle.Flat
                b.FlatAppearance.BorderSize = 0
                b.Width = 20
                b.Dock = DockStyle.Right
                b.ImageAlign = ContentAlignment.MiddleCenter
                Controls.Add(b)
            Next
            AddHandler _b1.Click, Sub(s, e) RaiseEvent ButtonCustomClick(Me, e)
            AddHandler _b2.Click, Sub(s, e) RaiseEvent ButtonCustom2Click(Me, e)
            ButtonCustom = New InputButtonSettings(_b1)
            ButtonCustom2 = New InputButtonSettings(_b2)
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

        Private ReadOnly _drop As New Button
        Private _host As ToolStripDropDown

        Public Event ButtonDropDownClick As CancelEventHandler

        Public Sub New()
            _drop.Text = "v"
            _drop.Width = 18
            _drop.Dock = DockStyle.Right
            _drop.FlatStyle = FlatStyle.Flat
            _drop.FlatAppearance.BorderSize = 0
            _drop.Cursor = Cursors.Default
            _drop.Visible = False
            Controls.Add(_drop)
            ButtonDropDown = New InputButtonSettings(_drop)
            AddHandler _drop.Click, Sub(s, e) ShowDropDown()
        End Sub

        Public ReadOnly Property ButtonDropDown As InputButtonSettings
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property DropDownControl As Control

        ''' <summary>Shows the drop-down control under the box.</summary>
        Public Sub ShowDropDown()
            Dim e As New CancelEventArgs
            RaiseEvent ButtonDropDownClick(Me, e)
            If e.Cancel OrElse DropDownControl Is Nothing Then Return
            If _host Is Nothing Then
                _host = New ToolStripDropDown
                _host.Items.Add(Keep(New ToolStripControlHost(DropDownControl)))
            End If
            _host.Show(Me, New Point(0, Height))
        End Sub

        Public Sub CloseDropDown()
            If _host IsNot Nothing Then _host.Close()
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
        Public Property FocusHighlightEnabled As Boolean
    End Class

    ''' <summary>A check box or radio button.</summary>
    Public Class CheckBoxX
        Inherits CheckBox

        Public Sub New()
        End Sub

        Public Property Style As eDotNetBarStyle
        Public Property CheckBoxStyle As eCheckBoxStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        ''' <summary>The value of the check box: True when checked, False when not.</summary>
        Public Property CheckValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CBool(value)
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

        Public Property SelectAllSignVisible As Boolean
        Public Property PaintEnhancedSelection As Boolean
        Public Property HighlightSelectedColumnHeaders As Boolean
    End Class

    Public Class ListViewEx
        Inherits ListView

        Public Sub New()
        End Sub

        Public ReadOnly Property Border As New ElementStyle
        Public Property DisabledBackColor As Color
    End Class

    ''' <summary>A panel with a caption (its Text) drawn at the top.</summary>
    Public Class GroupPanel
        Inherits Panel

        Public Sub New()
            Padding = New Padding(3, 20, 3, 3)
        End Sub

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DrawTitleBox As Boolean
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
