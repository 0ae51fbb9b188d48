<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlErrorList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.errorsListViewEX = New DevComponents.DotNetBar.Controls.ListViewEx
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.LabelXError = New   DevComponents.DotNetBar.LabelX
        Me.SuspendLayout()
        '
        'errorsListViewEX
        '
        Me.errorsListViewEX.Border.Class = "ListViewBorder"
        Me.errorsListViewEX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.errorsListViewEX.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.errorsListViewEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.errorsListViewEX.FullRowSelect = True
        Me.errorsListViewEX.Location = New System.Drawing.Point(0, 0)
        Me.errorsListViewEX.Name = "errorsListViewEX"
        Me.errorsListViewEX.Size = New System.Drawing.Size(474, 103)
        Me.errorsListViewEX.TabIndex = 2
        Me.errorsListViewEX.UseCompatibleStateImageBehavior = False
        Me.errorsListViewEX.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Line"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Column"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Message"
        Me.ColumnHeader3.Width = 4000
        '
        'LabelXError
        '
        Me.LabelXError.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.LabelXError.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelXError.Location = New System.Drawing.Point(0, 0)
        Me.LabelXError.Name = "LabelXError"
        Me.LabelXError.Size = New System.Drawing.Size(474, 103)
        Me.LabelXError.TabIndex = 3
        Me.LabelXError.Text = "To display syntax errors, right-click in the Editor pane and select Syntax Error " & _
            "Checking." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LabelXError.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'UserControlErrorList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.errorsListViewEX)
        Me.Controls.Add(Me.LabelXError)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "UserControlErrorList"
        Me.Size = New System.Drawing.Size(474, 103)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents errorsListViewEX As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelXError As   DevComponents.DotNetBar.LabelX

End Class
