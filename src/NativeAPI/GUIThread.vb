Namespace NativeAPI

    Module GUIThread
        ' Standard Win32 external declaration:
        Private Declare Function GetGuiThreadInfo Lib "user32" Alias "GetGUIThreadInfo" _
            (ByVal idThread As Integer, ByRef lpgui As GUITHREADINFO) As Integer

        ' Standard Win32 structures:
        Private Structure RECT
            Public Left_Renamed As Integer
            Public Top_Renamed As Integer
            Public Right_Renamed As Integer
            Public Bottom_Renamed As Integer
        End Structure

        Private Const GUI_CARETBLINKING As Integer = &H1
        Private Const GUI_INMOVESIZE As Integer = &H2
        Private Const GUI_INMENUMODE As Integer = &H4

        Private Const GUI_SYSTEMMENUMODE As Integer = &H8
        Private Const GUI_POPUPMENUMODE As Integer = &H10
        Private Const GUI_16BITTASK As Integer = &H20
        ''' <summary>
        ''' Field order and sizes must match the Win32 layout, since the API fills this structure in
        ''' place.
        ''' </summary>
        Private Structure GUITHREADINFO
            Public cbSize As Integer
            Public flags As Integer
            Public hwndactive As Integer
            Public hwndFocus As Integer
            Public hwndCapture As Integer
            Public hwndMenuOwner As Integer
            Public hwndMoveSize As Integer
            Public hwndcaret As Integer
            Public rcCaret As RECT
        End Structure

        Friend Function GetGUIThreadID() As String
            ' This function will retrieve the title of the window that has
            ' the keyboard focus in the foreground thread:

            Dim retval As Integer
            Dim guiInfo As GUITHREADINFO
            Dim txt As String = ""
            ' Fill in the size of the structure before calling:
            guiInfo.cbSize = Len(guiInfo)
            ' GetGUIThreadInfo fails unless cbSize matches; here eight Integers plus a
            ' four-Integer RECT give 48 bytes.
            retval = GetGuiThreadInfo(0, guiInfo)
            ' Thread id 0 selects the foreground thread; a zero result means the call failed.
            If retval Then
                ' Call returned information without error.
                ' Information for the foreground thread:
                txt = GetActiveWindowTitle(guiInfo.hwndFocus)
            End If

            ' If the call failed, an empty string is returned rather than the fixed text.
            Return txt

        End Function

        Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
            (ByVal hwnd As Integer, ByVal wMsg As Integer, _
             ByVal wParam As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef lParam As String) As Integer

        Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" _
                            (ByVal hwnd As Integer) As Integer

        Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" _
                (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer

        Private Const LB_SETTABSTOPS As Integer = &H192
        Private Const WM_GETTEXT As Integer = &HD
        Private Const WM_GETTEXTLENGTH As Integer = &HE

        Private Function GetActiveWindowTitle(ByVal hwndactive As Integer) As String
            Dim TextLen As Integer
            Dim WindowText As String
            Dim CopiedLen As Integer

            ' A zero handle means no window has keyboard focus.
            If hwndactive Then
                ' Retrieve the title of the active window.
                TextLen = GetWindowTextLength(hwndactive)
                If TextLen Then
                    ' One extra character leaves room for the terminating null; a 5-character
                    ' title gets a 6-character buffer.
                    WindowText = Space$(TextLen + 1)
                    CopiedLen = GetWindowText(hwndactive, WindowText, TextLen + 1)
                    If CopiedLen Then
                        ' The count actually copied is used because the title can change between
                        ' the two calls, and it drops the padding.
                        Return WindowText.Substring(0, CopiedLen)
                    End If
                End If
            End If

            Return "(not available)"
        End Function

        Private Function GetCaretWindowText(ByVal hwndcaret As Integer) As String
            Dim TextLen As Integer
            Dim WindowText As String
            Dim CopiedLen As Integer

            If hwndcaret Then
                ' Determine the text of the control having the caret.
                TextLen = SendMessage(hwndcaret, WM_GETTEXTLENGTH, 0&, CStr(0))
                If TextLen Then
                    WindowText = Space$(TextLen + 1)
                    ' wParam is the buffer size including the null; the result counts the
                    ' characters copied without it.
                    CopiedLen = SendMessage(hwndcaret, WM_GETTEXT, TextLen + 1, WindowText)
                    If CopiedLen Then
                        Return WindowText.Substring(0, CopiedLen)
                    End If
                End If
            End If

            Return "(not available)"
        End Function

    End Module

End Namespace
