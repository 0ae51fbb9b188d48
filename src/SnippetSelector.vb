' Hosts a hidden SyntaxEditor that shows the insert-snippet popup and hands back the chosen
' snippet text through the public code field with DialogResult OK. The form is shrunk to one pixel
' and painted in its transparency key, so only the popup is visible. A timer shows the popup after
' construction and watches the foreground window, while Escape, Backspace or losing focus close
' the form. Callers position it in character cells with SetPositionForConsole, and Load pulls it
' back onto the screen.
Imports System.Runtime.InteropServices
Imports ActiproSoftware.SyntaxEditor
Imports PSP.NativeAPI.Native
Imports PSP.XMLProfileUtilities
Imports System.Threading
Imports PSP.Components.PlusHost


Class SnippetSelector
    Public code As String
    Dim _fontSize As Size = Size.Empty
    Dim _consoleLocation As Point = Point.Empty
    Dim _x As Integer = 0
    Dim _y As Integer = 0
    Dim scrollYWidth As Integer = GetSystemMetrics(2) 'SM_CXVSCROLL
    Dim isShown As Boolean = False
    Dim hwnd As Integer = 0
    Dim Shared horizOffset As Integer = NativeAPI.Native.GetWindowHorizontalOffset
    Dim Shared vertOffset As Integer = NativeAPI.Native.GetWindowVerticalOffset

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ThemeName As String = ""

        ' These background fills use the same colour as TransparencyKey below, so the editor area
        ' renders transparent.
        With CType(SyntaxEditor1.Renderer, VisualStudio2005SyntaxEditorRenderer)

            .Border = New BlankBorder()
            .SelectionMarginBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(Color.FromArgb(1, 36, 86))
            .TextAreaBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(Color.FromArgb(1, 36, 86))
            .TextAreaDisabledBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(Color.FromArgb(1, 36, 86))
        End With
        SyntaxEditor1.Caret.BlinkInterval = 5000
        SyntaxEditor1.Document.ReadOnly = True
        SyntaxEditor1.IntelliPrompt.DropShadowEnabled = True
        TransparencyKey = Color.FromArgb(1, 36, 86)
        Me.Width = 1
        Me.Height = 1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Copies the snippet text out and cancels the activation, so nothing is inserted into the
    ''' hidden editor.
    ''' </summary>
    Private Sub SyntaxEditor1_CodeSnippetActivating(ByVal sender As System.Object, ByVal e As ActiproSoftware.SyntaxEditor.CodeSnippetEventArgs) Handles SyntaxEditor1.CodeSnippetActivating
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.code = e.CodeText
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The timer disables itself first. After showing the popup, the handler polls the foreground
    ''' window up to 20 times, 10 ms apart, which blocks the UI thread for about 200 ms. Once
    ''' another window is in front, its handle is remembered; otherwise the form closes.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If isShown = False Then
            SyntaxEditor1.IntelliPrompt.CodeSnippets.ShowInsertSnippetPopup(SyntaxEditor1.Caret.Offset, "Insert Code:", GlobalVars._snippetRoot, ActiproSoftware.SyntaxEditor.CodeSnippetTypes.Expansion)
            Dim cnt As Integer = 0
            Do
                cnt += 1
                If cnt > 20 Then
                    Me.Close()
                    Exit Sub
                End If

                hwnd = GetForegroundWindow()
                If hwnd <> Me.Handle Then
                    isShown = True
                    Exit Sub
                Else
                    Thread.Sleep(10)
                End If
            Loop
        Else
            ' If the remembered window no longer has the foreground, the form closes.
            If hwnd <> GetForegroundWindow() Then
                Me.Close()
            End If
        End If
    End Sub



    Private Sub selector_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.Close()
    End Sub

    Private Sub AdjustLocationForScreen()
        ' Make sure the dialog is visible on the current screen
        Dim currentScreen As Screen = Screen.FromControl(Me)

        ' Overflow at the bottom moves the form above the text row, up by its own height plus one
        ' character height. Overflow at the right shifts it left by exactly the excess.
        If Me.Bounds.Bottom > currentScreen.WorkingArea.Bottom Then
            Me.Top -= (Me.Height + _fontSize.Height)
        End If
        If Me.Bounds.Right > currentScreen.WorkingArea.Right Then
            Me.Left -= (Me.Bounds.Right - currentScreen.WorkingArea.Right)
        End If
    End Sub

    ''' <summary>
    ''' Turns a character cell into screen pixels. For an 8x12 font at column 10, row 5, pointX = 84
    ''' + horizOffset and pointY = 6*12 + vertOffset - 2 = 70 + vertOffset, where 2 = Fix((16 - 12)
    ''' / 2). Using row y + 1 puts the form just below the cursor line.
    ''' </summary>
    Public Sub SetPositionForConsole(ByVal consoleLocation As Point, ByVal x As Integer, ByVal y As Integer, _
                                     ByVal fontSize As Size)
        _consoleLocation = consoleLocation
        _fontSize = fontSize
        _x = x
        _y = y

        Dim fontVertOffset As Integer = Fix(((16 - fontSize.Height) / 2))
        Dim pointX As Integer = x * fontSize.Width + horizOffset + 4
        Dim pointY As Integer = ((y + 1) * fontSize.Height) + vertOffset - fontVertOffset

        Dim location As New Point(consoleLocation.X + pointX, _
                                  consoleLocation.Y + pointY)

        Me.Location = location

    End Sub

    ''' <summary>
    ''' Only records the cell; the form is not moved.
    ''' </summary>
    Public Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        _x = x
        _y = y

    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Me.Activate()
        MyBase.OnShown(e)
    End Sub

    ''' <summary>
    ''' Tab or Enter sets OK, and Escape or Backspace closes the form with Cancel. The key is then
    ''' still handed to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData

            Case Keys.Tab, Keys.Enter
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case Keys.Escape, Keys.Back
                Me.Close()
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Once the popup has been detected (isShown), focus coming back to the editor closes the form.
    ''' </summary>
    Private Sub SyntaxEditor1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditor1.GotFocus
        If isShown Then
            Me.Close()

        End If
    End Sub

    Private Sub SnippetSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLocationForScreen()
    End Sub

End Class
