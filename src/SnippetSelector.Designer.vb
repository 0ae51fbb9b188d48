<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnippetSelector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim Document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document()
        Dim VisualStudio2005SyntaxEditorRenderer1 As ActiproSoftware.SyntaxEditor.VisualStudio2005SyntaxEditorRenderer = New ActiproSoftware.SyntaxEditor.VisualStudio2005SyntaxEditorRenderer()
        Me.SyntaxEditor1 = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'SyntaxEditor1
        '
        Document1.ReadOnly = True
        Me.SyntaxEditor1.Document = Document1
        Me.SyntaxEditor1.IndentationGuidesVisible = False
        Me.SyntaxEditor1.IndicatorMarginVisible = False
        Me.SyntaxEditor1.Location = New System.Drawing.Point(-4, 0)
        Me.SyntaxEditor1.Name = "SyntaxEditor1"
        VisualStudio2005SyntaxEditorRenderer1.ResetAllPropertiesOnSystemColorChange = False
        Me.SyntaxEditor1.Renderer = VisualStudio2005SyntaxEditorRenderer1
        Me.SyntaxEditor1.ScrollBarType = CType(6, ActiproSoftware.SyntaxEditor.ScrollBarType)
        Me.SyntaxEditor1.SelectionMarginWidth = 0
        Me.SyntaxEditor1.Size = New System.Drawing.Size(146, 112)
        Me.SyntaxEditor1.TabIndex = 0
        '
        'SnippetSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(176, 158)
        Me.ControlBox = False
        Me.Controls.Add(Me.SyntaxEditor1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SnippetSelector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SyntaxEditor1 As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents Timer1 As System.Windows.Forms.Timer


End Class
