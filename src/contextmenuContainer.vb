' Shows a sorted, single-column list of completion candidates as a drop-shadowed popup over the
' console, and reports the user's choice through DialogResult and several public fields. Callers
' fill the list with the Add overloads, place it with SetPositionForConsole and SetAnchor, and
' read SelectedValue, Selecteddupindex, addchar, quickclose and linkid after it closes. On Load
' the list is sized once and kept on screen, console input is flushed, and onContextOpened may
' seed the typed text before Timer1 runs the first prefix search. Keys typed into the list are
' echoed to the console, collected in _currentInput and matched against items with _staticWord in
' front. Selection changes start Timer2, which places the f2 window beside the selected item with
' its tooltip text.
Imports System.IO

Partial Class contextmenuContainer
    Inherits Form


#Region "Declarations"

    ''' <summary>
    ''' Added to the window class style in CreateParams so the popup draws the standard Win32 drop
    ''' shadow.
    ''' </summary>
    Public Const CS_DROPSHADOW As Integer = &H20000

    ''' <summary>
    ''' Raised from Load with _currentInput by reference, so a handler can seed the typed text,
    ''' which Load then writes to the console and InitSelection searches for.
    ''' </summary>
    Public Event onContextOpened(ByRef info As String)
    ''' <summary>
    ''' Console cell where the typed text begins; it is not assigned here, and FormClosing, DoEscape
    ''' and KeyPress move the cursor to it to overwrite or redraw the echo.
    ''' </summary>
    Friend InitialLocation As Management.Automation.Host.Coordinates
    ''' <summary>
    ''' Written at InitialLocation before the blanking spaces when the echo is erased, and after the
    ''' typed text whenever KeyPress redraws it.
    ''' </summary>
    Friend DiscardText As String = ""
    ''' <summary>
    ''' True when "." or "\" closed the menu with an item selected; space and an empty selection
    ''' leave it False.
    ''' </summary>
    Public quickclose As Boolean
    ''' <summary>
    ''' Becomes " " when space closes the menu with an item selected, so the caller can append it;
    ''' otherwise "".
    ''' </summary>
    Public addchar As String = ""
    ''' <summary>
    ''' Set to "F1" with the item text by "?" on a cmdlet item, or to the values from f2's link
    ''' click, just before DoEscape closes the form.
    ''' </summary>
    Public linkid As String = ""
    Public linkcontent As String = ""

    ''' <summary>
    ''' Added by SetPositionForConsole to turn console cell positions into screen pixels; computed
    ''' once for the type.
    ''' </summary>
    Private Shared horizOffset As Integer = PSP.NativeAPI.Native.GetWindowHorizontalOffset()
    Private Shared vertOffset As Integer = PSP.NativeAPI.Native.GetWindowVerticalOffset()
    Private _defaultSize As Integer = 10
    Private _minWidth As Integer = 100
    ''' <summary>
    ''' Last word of the prefix given to SetPrefix; placed before _currentInput for every search and
    ''' for SelectedValue.
    ''' </summary>
    Private _staticWord As String = ""
    Private _fontSize As Size = Size.Empty
    Private _consoleLocation As Point = Point.Empty
    Private _x As Integer
    Private _y As Integer
    ''' <summary>
    ''' Added to the list width only when there are more items than visible rows.
    ''' </summary>
    Private scrollYWidth As Integer = PSP.NativeAPI.Native.GetSystemMetrics(PSP.NativeAPI.Native.SM_CXVSCROLL)
    Private _currentInput As String = ""
    ''' <summary>
    ''' Cursor position from SetAnchor, used for backspacing and for placing the cursor on a quick
    ''' close.
    ''' </summary>
    Private _startPosition As Management.Automation.Host.Coordinates
    Private _isNoFS As Boolean
    ''' <summary>
    ''' Stays True until any added text contains "."; while True, typing "." selects the quick-edit
    ''' path in KeyPress.
    ''' </summary>
    Private _isQuickEditAllowed As Boolean = True

    ''' <summary>
    ''' SW_SHOWNA and SWP_NOACTIVATE show and move f2 without activating it, so the menu keeps
    ''' keyboard focus.
    ''' </summary>
    Private Const SW_SHOWNA As Integer = 8
    Private Const HWND_TOP As Integer = 0
    Private Const SWP_NOSIZE As Integer = 1
    Private Const SWP_NOACTIVATE As Integer = 16

    Private WithEvents f2 As fToolip

    ''' <summary>
    ''' Tracks whether f2 is currently shown, so scrolling hides it only once.
    ''' </summary>
    Private qtvisible As Boolean
#End Region

#Region "Properties and Construtors"


    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim baseParams As CreateParams = MyBase.CreateParams
            baseParams.ClassStyle += CS_DROPSHADOW
            Return baseParams
        End Get
    End Property

    Sub New(ByVal font As String, ByVal size As Integer)
        Me.New()
        ListView1.Font = New Font(font, size)
    End Sub

    ''' <summary>
    ''' Items are sorted ascending because ResizeListView selects Items(0) as the first entry, and
    ''' FindItemWithText returns the first item that starts with the search text; column width 60 is
    ''' replaced by the autosize in ResizeListView.
    ''' </summary>
    Sub New()

        MyBase.New()
        InitializeComponent()

        With ListView1
            .ShowItemToolTips = False
            .Columns.Add("Name")
            .MultiSelect = False
            .Sorting = SortOrder.Ascending
            .View = View.Details
            .BorderStyle = BorderStyle.FixedSingle
            .FullRowSelect = True
            .GridLines = False
            .HeaderStyle = ColumnHeaderStyle.None
            .Scrollable = True
            ' GetImageIndexForPath adds icons to this image list, so icons extracted for one menu
            ' are reused by later ones.
            .SmallImageList = PSP.Components.PlusHost.main._hostControl.ContextMenuImageList
            .AllowColumnReorder = False
            .Columns(0).Width = 60
        End With

        addchar = ""
        _isQuickEditAllowed = True

    End Sub
#End Region

#Region "ADD"

    Public Sub Add(ByVal text As String)

        ' Uses icon index 0 and no tooltip.
        Add(text, 0, "")

    End Sub

    ''' <summary>
    ''' Keeps only the text after the last space, e.g. "Get-Item C:\Win" becomes "C:\Win"; a space
    ''' only at index 0 is kept because LastIndexOf must be above 0.
    ''' </summary>
    Public Sub SetPrefix(ByVal text As String)

        _staticWord = text

        Try
            If _staticWord.LastIndexOf(" ") > 0 Then
                _staticWord = _staticWord.Substring(_staticWord.LastIndexOf(" ") + 1)
            End If
        Catch
        End Try

    End Sub

    Public Sub Add(ByVal text As String, ByVal iconindex As Integer, ByVal tooltip As String)

        ' Every Add overload disables quick edit once any item text contains a dot.
        If text.Contains(".") Then
            _isQuickEditAllowed = False
        End If

        Dim item As ListViewItem = ListView1.Items.Add(text, iconindex)
        item.ToolTipText = tooltip
    End Sub

    Public Sub Add(ByVal text As String, ByVal imagename As String, ByVal tooltip As String)

        If text.Contains(".") Then
            _isQuickEditAllowed = False
        End If

        ' Strips every &, double and single quote, not only the leading one, then trims; e.g. &
        ' "C:\a b\x.txt" becomes C:\a b\x.txt.
        If tooltip.StartsWith("&") Then
            tooltip = tooltip.Replace("&", "").Replace("""", "").Replace("'", "").Trim
        ElseIf tooltip.StartsWith("""") Then
            tooltip = tooltip.Replace("""", "").Trim
        ElseIf tooltip.StartsWith("'") Then
            tooltip = tooltip.Replace("'", "").Trim
        End If

        Dim imageIndex As String = GetImageIndexForPath(tooltip)


        ' Paths under the current location are shown relative and quoted when they contain spaces;
        ' e.g. location "C:\Work" (length 7) and tooltip "C:\Work\my file.txt" give Substring(8) =
        ' "my file.txt", shown as "my file.txt" in quotes.
        If tooltip.ToLower.StartsWith(PSP.Components.PlusHost.main._currentlocation.ToLower) Then
            If PSP.Components.PlusHost.main._currentlocation.EndsWith("\") Then
                text = tooltip.Substring(PSP.Components.PlusHost.main._currentlocation.Length)
            Else
                text = tooltip.Substring(PSP.Components.PlusHost.main._currentlocation.Length + 1)
            End If

            If text.Contains(" ") Then
                text = """" & text & """"
            End If

        End If

        Dim item As ListViewItem = ListView1.Items.Add(text, imageIndex)
        item.ToolTipText = tooltip

    End Sub

    ''' <summary>
    ''' Returns the image key: the lower-cased path when it is already cached or an icon was
    ''' extracted, "file" or "folder" when the path exists but no shell icon came back, and
    ''' "property" when the path is neither a file nor a folder.
    ''' </summary>
    Public Function GetImageIndexForPath(ByVal path As String) As String
        GetImageIndexForPath = "property"

        If PSP.Components.PlusHost.main._hostControl.ContextMenuImageList.Images.IndexOfKey(path.ToLower.ToString()) = -1 Then
            Dim isfile As Boolean = False
            If File.Exists(path) Then
                isfile = True
                GetImageIndexForPath = "file"
            ElseIf Directory.Exists(path) Then
                isfile = True
                GetImageIndexForPath = "folder"
            End If

            If isfile = True Then
                Dim iconExtrac As New FileIcon(path)
                iconExtrac.Flags = iconExtrac.Flags Or FileIcon.SHGetFileInfoConstants.SHGFI_SMALLICON
                iconExtrac.GetInfo()
                If Not iconExtrac.ShellIcon Is Nothing Then
                    PSP.Components.PlusHost.main._hostControl.ContextMenuImageList.Images.Add(path.ToLower.ToString(), iconExtrac.ShellIcon)
                    GetImageIndexForPath = path.ToLower.ToString
                End If
            Else
                _isNoFS = True
            End If
        Else
            GetImageIndexForPath = path.ToLower.ToString
        End If

    End Function

    ''' <summary>
    ''' Hides f2 on scrolling, because its position was worked out from the selected item's position
    ''' before the scroll.
    ''' </summary>
    Private Sub ListView1_HorizontalScoll() Handles ListView1.VerticalScroll
        Try
            If Not f2 Is Nothing Then
                If qtvisible Then
                    NativeAPI.Native.ShowWindow(f2.Handle, 0)
                    qtvisible = False
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' Tooltip placement is deferred to Timer2_Tick rather than done inside the selection
        ' event.
        Timer2.Interval = 10
        Timer2.Enabled = True
    End Sub


    Public Sub Add(ByVal text As String, ByVal imagekey As String)

        If text.Contains(".") Then
            _isQuickEditAllowed = False
        End If

        Dim value2 As String

        Try

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
        ' Adds four spaces after each tab, e.g. "a", tab, "b" becomes "a", tab, four spaces, "b".
        value2 = text.Replace(vbTab, vbTab & "    ")
        ListView1.Items.Add(value2, imagekey)

    End Sub

    Public Sub AddWithTooltip(ByVal text As String, ByVal imagekey As String, ByVal tooltip As String, ByVal dupindex As String)

        If text.Contains(".") Then
            _isQuickEditAllowed = False
        End If

        Dim value2 As String

        Try
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        value2 = text.Replace(vbTab, vbTab & "    ")

        ' dupindex becomes the item's Name, which Selecteddupindex returns, so items with equal
        ' text can be told apart.
        Dim item As ListViewItem = ListView1.Items.Add(dupindex, value2, imagekey)
        item.ToolTipText = tooltip

    End Sub

    Public Sub ClearItems()
        ListView1.Items.Clear()
    End Sub

#End Region

#Region "Utils"

    ''' <summary>
    ''' Expects SetPositionForConsole to have set _fontSize. A bottom overflow moves the popup above
    ''' the input line by its height plus one text row, e.g. height 200 and row 16 move Top up 216;
    ''' a right overflow shifts it left by exactly the overflow.
    ''' </summary>
    Private Sub AdjustLocationForScreen()
        Dim currentScreen As Screen = Screen.FromControl(Me)

        If Bounds.Bottom > currentScreen.WorkingArea.Bottom Then
            Top -= (Height + _fontSize.Height)
        End If

        If Me.Bounds.Right > currentScreen.WorkingArea.Right Then
            Me.Left -= (Me.Bounds.Right - currentScreen.WorkingArea.Right)
        End If
    End Sub

    ''' <summary>
    ''' x and y are console cells, and y + 1 puts the popup on the row below the cursor; e.g. x=10,
    ''' y=5, font 8x16 and offsets 8 and 30 give an offset of (88, 126) from consoleLocation.
    ''' </summary>
    Public Sub SetPositionForConsole(ByVal consoleLocation As Point, ByVal x As Integer, ByVal y As Integer, ByVal fontSize As Size)
        Dim xDist As Integer = x * fontSize.Width + horizOffset
        Dim yDist As Integer = (y + 1) * fontSize.Height + vertOffset

        _consoleLocation = consoleLocation
        _fontSize = fontSize
        _x = x
        _y = y

        Dim screenPoint As New Point(consoleLocation.X + xDist, consoleLocation.Y + yDist)
        Me.Location = screenPoint

    End Sub

#End Region

#Region "Closing and Losing focus "

    Private Sub contextmenuContainer_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

        ' DoEvents lets the activation finish so ActiveForm shows the newly active form;
        ' activating the form named "ftoolip" keeps the menu open.
        Application.DoEvents()
        If Not ActiveForm Is Nothing AndAlso ActiveForm.Name.ToLower = "ftoolip" Then
            ListView1.Focus()
            Exit Sub
        End If

        If Not f2 Is Nothing Then
            f2.Close()
            f2 = Nothing
        End If
        Me.Close()

    End Sub

    Private Sub contextmenuContainer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Typed text that was not accepted is erased by writing DiscardText and one space per
        ' typed character at InitialLocation, then the cursor is put back where it was.
        If _currentInput.Length > 0 And Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Dim cursorPosition As Management.Automation.Host.Coordinates = PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = InitialLocation
            Console.Write(DiscardText & New String(" ", _currentInput.Length))
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = cursorPosition
            _currentInput = ""
        End If
        If Not f2 Is Nothing Then
            f2.Close()
            f2 = Nothing
        End If


    End Sub

    Private Sub contextmenuContainer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Not f2 Is Nothing Then
            f2.Close()
            f2 = Nothing
        End If
        Me.Close()
    End Sub

#End Region

#Region "First Load "

    ''' <summary>
    ''' Set by Load, so ResizeListView sizes the list on every call made before the form has loaded
    ''' and on none after it.
    ''' </summary>
    Dim resized As Boolean

    ''' <summary>
    ''' Reads Items(0), so at least one item must exist. Height is the row height times the lesser
    ''' of 10 and the item count, plus 1; e.g. 25 rows of 17 pixels give 171 with a scroll bar, and
    ''' 3 give 52. Width is the content width, at least 100.
    ''' </summary>
    Friend Sub ResizeListView()
        If resized Then
            Exit Sub
        End If

        listview1.SuspendLayout()

        ListView1.Sort()
        If ListView1.Items.Count > 0 Then
            ListView1.Items(0).Selected = True
        End If
        Dim maxWidth As Integer
        Dim len As Integer = _defaultSize

        If len > ListView1.Items.Count Then
            len = ListView1.Items.Count
        End If

        ListView1.Height = ListView1.Items(0).Bounds.Height * len + 1

        ListView1.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)

        maxWidth = _minWidth
        If ListView1.Columns(0).Width > maxWidth Then
            maxWidth = ListView1.Columns(0).Width
        End If

        If (ListView1.Items.Count > len) Then
            ListView1.Width = maxWidth + scrollYWidth
        Else
            ListView1.Width = maxWidth
        End If
        ' The list's border is added, so that rows and column fit inside it without scroll bars.
        ListView1.Size += ListView1.Size - ListView1.ClientSize

        listview1.resumelayout()

        Me.Width = ListView1.Width
        Me.Height = ListView1.Height

    End Sub

    ''' <summary>
    ''' Free screen pixels to the left and right of the list, -1 until Load sets them; Timer2_Tick
    ''' picks f2's side from them.
    ''' </summary>
    Private spaceRight As Integer = -1
    Private spaceLeft As Integer = -1

    Private Sub contextmenuContainer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ResizeListView()

        AdjustLocationForScreen()
        Dim cHandle As IntPtr

        Dim WorkingArea As Rectangle = SystemInformation.VirtualScreen
        Dim screenwidth As Integer = WorkingArea.Width

        Dim leftpoint As Point = ListView1.PointToScreen(New Point(ListView1.Left, ListView1.Top))
        spaceLeft = leftpoint.X
        spaceRight = screenwidth - (leftpoint.X + ListView1.Width)
        resized = True

        ' Flushing discards keys pressed before the popup appeared, so the console does not read
        ' them later.
        cHandle = NativeAPI.Native.GetStdHandle(NativeAPI.Native.STD_INPUT_HANDLE)
        NativeAPI.Native.FlushConsoleInputBuffer(cHandle)

        _currentInput = ""

        RaiseEvent onContextOpened(_currentInput)

        Console.Write(_currentInput)

        ' InitSelection waits for this one-shot timer, so it runs after Load has finished.
        Timer1.Interval = 10
        Timer1.Enabled = True

    End Sub

    Public Sub SetAnchor(ByVal anchor As Management.Automation.Host.Coordinates)

        _startPosition = anchor

    End Sub

#End Region

#Region "Key Handling"

    ''' <summary>
    ''' Tab and Enter accept with OK, and Escape goes to DoEscape. Backspace erases one echoed
    ''' character at _startPosition and shortens _currentInput; with nothing typed it acts as
    ''' Escape.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData
            Case Keys.Tab
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case Keys.Enter
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case Keys.Escape
                DoEscape()
            Case Keys.Back
                If _currentInput.Length > 0 Then
                    PSP.Components.PlusHost.main._hostControl.PSPlusHost.uiP.WriteBackSpace(_startPosition)
                    _currentInput = _currentInput.Substring(0, _currentInput.Length - 1)
                Else
                    DoEscape()
                End If

        End Select

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Returned by SelectedValue when no item is selected; set by DoEscape or the property setter.
    ''' </summary>
    Private custominput As String = ""

    ''' <summary>
    ''' Clearing the items makes SelectedValue fall through to custominput. With typed text the echo
    ''' is erased and the text is kept as a result with OK, e.g. prefix "Get-" and typed "Fo" give
    ''' "Get-Fo"; with nothing typed the result is Cancel.
    ''' </summary>
    Private Sub DoEscape()
        ListView1.Items.Clear()
        If _currentInput.Length > 0 Then
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = InitialLocation
            Console.Write(DiscardText & New String(" ", _currentInput.Length))
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = InitialLocation
            custominput = _staticWord & _currentInput
            _currentInput = ""
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Activating takes keyboard focus from the console so KeyPress and ProcessDialogKey
        ' receive the keys.
        Me.Activate()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Me.DialogResult = IIf(ListView1.SelectedItems.Count > 0, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
        Me.Close()
    End Sub

    Public ReadOnly Property Selecteddupindex() As String
        Get
            If ListView1.SelectedItems.Count > 0 Then
                Return ListView1.SelectedItems(0).Name
            End If
            ' With nothing selected this yields "-1" as text.
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Checks in order: the selected item's text, then _staticWord &amp; _currentInput while
    ''' custominput is empty, then custominput.
    ''' </summary>
    Public Property SelectedValue() As String
        Get
            If ListView1.SelectedItems.Count > 0 Then
                Return ListView1.SelectedItems(0).Text
            End If

            If custominput = "" Then
                Return _staticWord & _currentInput
            End If

            Return custominput

        End Get
        Set(ByVal value2 As String)
            custominput = value2
        End Set
    End Property


    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress


        Dim value As String = e.KeyChar

        ' "." turns into the quick-edit path only while no item text contains a dot.
        If _isQuickEditAllowed AndAlso value = "." Then
            value = "quickedit"
        End If

        Select Case value
            Case "quickedit"
                quickclose = True
                GlobalVars.quickCloseKey = "."
                ' With nothing selected the "." is passed to SendText and the menu closes without
                ' quickclose; otherwise the cursor returns to the anchor first.
                If ListView1.SelectedItems.Count = 0 Then
                    quickclose = False
                    NativeAPI.Native.SendText(".")
                Else

                    PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = _startPosition
                End If
                e.Handled = True
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            Case "\"
                quickclose = True
                GlobalVars.quickCloseKey = "\"
                ' "\" closes the menu only with a selection and a non-empty prefix plus input;
                ' otherwise it falls through and is typed and searched like any other character.
                If ListView1.SelectedItems.Count = 0 = True OrElse _staticWord & _currentInput = "" = True Then
                    quickclose = False
                Else
                    PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = _startPosition
                    e.Handled = True
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Exit Sub
                End If
            ' Space always closes with OK: addchar keeps it for a selected item, or it goes to
            ' SendText when nothing is selected.
            Case " "
                quickclose = False
                If ListView1.SelectedItems.Count = 0 Then
                    addchar = ""
                    NativeAPI.Native.SendText(" ")
                Else
                    addchar = " "
                End If
                e.Handled = True
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            ' Enter is handled in ProcessDialogKey, so its character is ignored here.
            Case vbCr
                Exit Sub
            ' Matches every remaining character, because value equals KeyChar outside the
            ' quick-edit case; only "?" on a cmdlet item is handled specially.
            Case e.KeyChar
                If e.KeyChar = "?" AndAlso ListView1.SelectedItems.Count > 0 AndAlso ListView1.SelectedItems(0).ImageKey.ToLower = "cmdlet" Then
                    linkid = "F1"
                    linkcontent = ListView1.SelectedItems(0).Text
                    DoEscape()
                    Exit Sub
                End If

        End Select
        ' Backspace is handled in ProcessDialogKey, so Chr(8) is neither stored nor echoed.
        If e.KeyChar <> Chr(8) Then
            _currentInput &= e.KeyChar
        End If

        ' Redraws the typed text followed by DiscardText and two spaces at InitialLocation, then
        ' puts the cursor back.
        If DiscardText <> "" Then
            Dim pos As Management.Automation.Host.Coordinates = PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = InitialLocation
            Console.Write(_currentInput & DiscardText & "  ")
            PSP.Components.PlusHost.main._hostControl.PSPlusHost.UI.RawUI.CursorPosition = pos
        End If

        If e.KeyChar <> Chr(8) Then
            Console.Write(e.KeyChar)
        End If
        ' Case-insensitive prefix search; e.g. prefix "Get-" and typed "Ch" select the first item
        ' starting with "Get-Ch".
        Dim searchItem As ListViewItem = ListView1.FindItemWithText(_staticWord & _currentInput)

        If Not searchItem Is Nothing Then
            ListView1.SelectedItems.Clear()
            searchItem.Selected = True
            searchItem.EnsureVisible()
            ListView1.FocusedItem = searchItem
        Else

            ListView1.SelectedItems.Clear()
            ListView1.FocusedItem = Nothing
            ' With no match, ".", "(" and ")" accept and close the menu; other characters leave it
            ' open with nothing selected.
            Select Case value
                Case "."
                    GoTo addchars
                Case "("
                    GoTo addchars
                Case ")"
                    GoTo addchars
            End Select

            GoTo unknown


addchars:
            ' With custominput empty, SelectedValue is _staticWord & _currentInput, which already
            ' ends with the character just appended, so SendText is skipped in that case.
            If SelectedValue.EndsWith(value) Then

            Else
                NativeAPI.Native.SendText(value)
            End If
            e.Handled = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
unknown:
        End If


        e.Handled = True

    End Sub


#End Region

#Region "First Item Selection & Quick Edit"

    ''' <summary>
    ''' Repeats the KeyPress search for text seeded through onContextOpened; when nothing matches
    ''' and that text ends in ".", "(" or ")", that character is passed to SendText and the menu
    ''' closes with OK. Empty input leaves the menu open.
    ''' </summary>
    Private Sub InitSelection()
        Dim searchItem As ListViewItem = ListView1.FindItemWithText(_staticWord & _currentInput)

        If Not searchItem Is Nothing Then
            ListView1.SelectedItems.Clear()
            searchItem.Selected = True
            searchItem.EnsureVisible()
            ListView1.FocusedItem = searchItem
        Else

            ListView1.SelectedItems.Clear()
            ListView1.FocusedItem = Nothing

            Dim value As String = ""
            If _currentInput.Length > 0 Then
                value = _currentInput.Substring(_currentInput.Length - 1)
            End If

            Select Case value
                Case "."
                    GoTo addchars
                Case "("
                    GoTo addchars
                Case ")"
                    GoTo addchars
            End Select

            GoTo unknown


addchars:
            NativeAPI.Native.SendText(value)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
unknown:
        End If


    End Sub

#End Region

#Region "Timer's"
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        InitSelection()
    End Sub

    ''' <summary>
    ''' Hides f2 when nothing is selected or the item has no tooltip, and creates it only on first
    ''' use. The label's maximum width is the larger free side, with anything over 2000 reduced to
    ''' 500. f2 goes left of the item when the text is wider than the right space and the left space
    ''' is larger; e.g. right 150, left 900 and width 300 put it at the item's screen X minus 310.
    ''' Otherwise it sits one list width to the right.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Timer2.Enabled = False

        If ListView1.SelectedIndices.Count = 0 Then
            If Not f2 Is Nothing Then
                NativeAPI.Native.ShowWindow(f2.Handle, 0)
                qtvisible = False
            End If
            Exit Sub
        End If

        If f2 Is Nothing Then
            f2 = New fToolip
        End If

        Try
            If ListView1.SelectedItems(0).ToolTipText = "" Then
                NativeAPI.Native.ShowWindow(f2.Handle, 0)
                qtvisible = False
                Exit Sub
            End If

            Dim pointHelp As Point = ListView1.SelectedItems(0).Position

            f2.MarkupLabel1.Text = ListView1.SelectedItems(0).ToolTipText
            Dim MaxWidthAvl As Integer = Math.Max(spaceRight, spaceLeft)
            If MaxWidthAvl > 2000 Then
                MaxWidthAvl = 500
            End If

            f2.MarkupLabel1.MaxWidth = MaxWidthAvl

            If f2.MarkupLabel1.GetPreferredSize.Width > spaceRight AndAlso spaceLeft > spaceRight Then
                pointHelp = ListView1.PointToScreen(pointHelp)
                NativeAPI.Native.SetWindowPos(f2.Handle, New IntPtr(0), pointHelp.X - f2.MarkupLabel1.GetPreferredSize.Width - 10, pointHelp.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, SWP_NOACTIVATE)
            Else
                pointHelp.X += ListView1.Width
                pointHelp = ListView1.PointToScreen(pointHelp)
                NativeAPI.Native.SetWindowPos(f2.Handle, New IntPtr(0), pointHelp.X, pointHelp.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, SWP_NOACTIVATE)
            End If

            NativeAPI.Native.ShowWindow(f2.Handle, SW_SHOWNA)
            qtvisible = True

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Records the link and closes through DoEscape, so any typed text is still erased and kept.
    ''' </summary>
    Private Sub f2_onLinkClick(ByVal id As String, ByVal content As String) Handles f2.onLinkClick
        linkid = id
        linkcontent = content
        DoEscape()
    End Sub
#End Region

End Class
