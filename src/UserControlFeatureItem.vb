''' <summary>
''' A DotNetBar-styled user control that shows one item as an icon, a title, a description and a
''' link label, and switches between three layouts through State. Title, Description and Links read
''' and write the label texts directly, while ImageFile loads the icon. Setting State resizes the
''' control and shows, hides, restacks and recolors its labels inside one suspended layout pass.
''' Left clicks on the icon, title, description or Panel1 raise featureClick with the current title
''' text, and a link clicked inside the link label's markup raises navgateClick with that link's
''' href.
''' </summary>
Public Class UserControlFeatureItem


    Event featureClick(ByVal sender As Object, ByVal title As String)
    Event navgateClick(ByVal sender As Object, ByVal url As String)

    ''' <summary>
    ''' Starts at -1, which matches no layout case, so the designer layout stays in place until
    ''' State is first set.
    ''' </summary>
    Private _State As Int32 = -1

    ''' <summary>
    ''' The values of State: 0 collapsed, 1 expanded, 2 the news layout on a white background.
    ''' </summary>
    Public Enum FeatureState
        ''' <summary>
        ''' These values match the integers that State tests, but State takes an Int32, so callers
        ''' pass them as integers.
        ''' </summary>
        NotOpen = 0
        IsOpen = 1
        NeutralizedAlternateBackColor = 2
    End Enum

    Public WriteOnly Property ImageFile() As String
        Set(ByVal value As String)
            ' PictureBox.Load accepts a file path or URL and loads it synchronously, so a bad path
            ' raises an exception here.
            PictureBoxIcon.Load(value)
        End Set
    End Property

    Public Property State() As Int32
        Get
            Return _State
        End Get
        Set(ByVal value As Int32)

            ' Suspending layout lets the height, visibility and z-order changes apply in one pass,
            ' and Refresh then repaints at once.
            SuspendLayout()
            _State = value

            ' There is no Case Else, so any value other than 0, 1 or 2 is stored and returned by
            ' the getter but leaves the layout unchanged.
            Select Case (_State)
                Case 0
                    Me.Height = 50
                    LabelXDescription.Visible() = False
                    LabelXDescription.Height() = 60
                    LabelXLink.Visible() = False
                    LabelXTitle.Cursor = System.Windows.Forms.Cursors.Default
                    LabelXDescription.Cursor = System.Windows.Forms.Cursors.Default
                    BackColor = System.Drawing.Color.White
                Case 1
                    Me.Height = 175
                    LabelXDescription.Visible() = True
                    LabelXDescription.Height() = 60
                    LabelXLink.Visible() = True
                    LabelXDescription.BringToFront()
                    LabelXLink.BringToFront()
                    LabelXTitle.Cursor = System.Windows.Forms.Cursors.Default
                    LabelXDescription.Cursor = System.Windows.Forms.Cursors.Default
                    PictureBoxIcon.Cursor = System.Windows.Forms.Cursors.Default
                    BackColor = System.Drawing.Color.Gainsboro
                Case 2
                    ' The description gets 50 of the 80 pixels here, against 60 in the 175-pixel
                    ' expanded layout, and the title and description switch to a hand cursor.
                    Me.Height = 80
                    LabelXDescription.Visible() = True
                    LabelXDescription.Height() = 50
                    LabelXLink.Visible() = False
                    LabelXDescription.BringToFront()
                    LabelXTitle.Cursor = System.Windows.Forms.Cursors.Hand
                    LabelXDescription.Cursor = System.Windows.Forms.Cursors.Hand
                    Panel2.Visible = False
                    BackColor = System.Drawing.Color.White
                    LabelXDescription.TextAlignment = System.Drawing.StringAlignment.Near
            End Select

            ResumeLayout()
            Refresh()

        End Set
    End Property

    Public Property Title() As String
        Get
            Return LabelXTitle.Text
        End Get
        Set(ByVal value As String)
            LabelXTitle.Text = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return LabelXDescription.Text
        End Get
        Set(ByVal value As String)
            LabelXDescription.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The hrefs that navgateClick reports come from links clicked within this text.
    ''' </summary>
    Public Property Links() As String
        Get
            Return LabelXLink.Text
        End Get
        Set(ByVal value As String)
            LabelXLink.Text = value
        End Set
    End Property


    Private Sub LabelXLink_MarkupLinkClick(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.MarkupLinkClickEventArgs) Handles LabelXLink.MarkupLinkClick
        ' Passes only this control and the clicked link's href, and no navigation happens here.
        RaiseEvent navgateClick(Me, e.HRef)
    End Sub


    Private Sub PictureBoxIcon_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxIcon.MouseClick
        ' Only left clicks count. The title, Panel1 and description handlers repeat the same check
        ' and event, so all four areas act as one click target that reports the title.
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            RaiseEvent featureClick(Me, LabelXTitle.Text)
        End If
    End Sub

    Private Sub LabelXTitle_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelXTitle.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            RaiseEvent featureClick(Me, LabelXTitle.Text)
        End If
    End Sub

    Private Sub Panel1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            RaiseEvent featureClick(Me, LabelXTitle.Text)
        End If
    End Sub

    Private Sub LabelXDescription_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelXDescription.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            RaiseEvent featureClick(Me, LabelXTitle.Text)
        End If
    End Sub
End Class
