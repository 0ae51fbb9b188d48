<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlCallStack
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
        Me.lstCallStackResults = New DevComponents.DotNetBar.Controls.ListViewEx
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lstCallStackResults
        '
        Me.lstCallStackResults.Border.Class = "ListViewBorder"
        Me.lstCallStackResults.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lstCallStackResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstCallStackResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCallStackResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstCallStackResults.Location = New System.Drawing.Point(0, 0)
        Me.lstCallStackResults.MultiSelect = False
        Me.lstCallStackResults.Name = "lstCallStackResults"
        Me.lstCallStackResults.Size = New System.Drawing.Size(600, 159)
        Me.lstCallStackResults.TabIndex = 1
        Me.lstCallStackResults.UseCompatibleStateImageBehavior = False
        Me.lstCallStackResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = My.Resources.Messages.txtTrial1
        Me.ColumnHeader1.Width = 5000
        '
        'UserControlCallStack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstCallStackResults)
        Me.Name = "UserControlCallStack"
        Me.Size = New System.Drawing.Size(600, 159)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCallStackResults As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

End Class
