''' <summary>
''' ListView that raises an event for each scroll message it receives, before the base control
''' handles it.
''' </summary>
Friend Class ListViewScroll : Inherits ListView

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Design Functions"
    'You may need to consider hiding these from the designer and/or controlling serialization
    'You could use the Browsable(False) and DesignerSerializationVisibility(Hidden) attributes
    'For more information, take a look at DesignOnlyAttribute Class

    ''' <summary>
    ''' Event triggered whenever the ListViewScroll control is scrolled Vertically
    ''' </summary>
    Friend Event VerticalScroll()

    ''' <summary>
    ''' Event triggered whenever the ListViewScroll control is scrolled Horizontally
    ''' </summary>
    Friend Event HorizontalScoll()


#End Region




    ''' <summary>
    ''' All Messsage Goes Through this functions
    ''' </summary>
    <Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Select Case m.Msg

            ' 277 is WM_VSCROLL and 276 is WM_HSCROLL, so handlers run before the list has
            ' actually moved.
            Case 277 'Scroll Vertical
                RaiseEvent VerticalScroll()
            Case 276 'Scroll Horizontal
                RaiseEvent HorizontalScoll()
        End Select

        ' Every message must still reach the base ListView, or it would stop scrolling and
        ' painting.
        MyBase.WndProc(m)

    End Sub

    ''' <summary>
    ''' Mono's ListView selects its focused item on a Space key-down before KeyPress runs; the
    ''' Space is left to the owner's KeyPress, which decides by the current selection.
    ''' </summary>
    Public Overrides Function PreProcessMessage(ByRef msg As System.Windows.Forms.Message) As Boolean
        If msg.Msg = &H100 AndAlso CInt(msg.WParam) = Keys.Space Then Return False
        Return MyBase.PreProcessMessage(msg)
    End Function


End Class
