Namespace Global.SCCSourceControl

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class UserControlFileSCC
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
            Me.components = New System.ComponentModel.Container
            Me.Toolbar1 = New DevComponents.DotNetBar.Bar
            Me.buttonItemSetup = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemConnect = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemGet = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemCheckOut = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemCheckIn = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemUndoCheckOut = New DevComponents.DotNetBar.ButtonItem
            Me.buttonItemRefresh = New DevComponents.DotNetBar.ButtonItem
            Me.treeViewDirFile = New System.Windows.Forms.TreeView
            CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Toolbar1
            '
            Me.Toolbar1.AntiAlias = True
            Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Top
            Me.Toolbar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
            Me.Toolbar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonItemSetup, Me.buttonItemConnect, Me.buttonItemGet, Me.buttonItemCheckOut, Me.buttonItemCheckIn, Me.buttonItemUndoCheckOut, Me.buttonItemRefresh})
            Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
            Me.Toolbar1.Name = "Toolbar1"
            Me.Toolbar1.RoundCorners = False
            Me.Toolbar1.Size = New System.Drawing.Size(300, 25)
            Me.Toolbar1.Stretch = True
            Me.Toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.Toolbar1.TabIndex = 0
            Me.Toolbar1.TabStop = False
            Me.Toolbar1.Text = "Bar1"
            '
            'buttonItemSetup
            '
            Me.buttonItemSetup.Enabled = False
            Me.buttonItemSetup.Name = "buttonItemSetup"
            Me.buttonItemSetup.Text = "Setup"
            Me.buttonItemSetup.Tooltip = "Choose the source control plug-in"
            '
            'buttonItemConnect
            '
            Me.buttonItemConnect.Enabled = False
            Me.buttonItemConnect.Name = "buttonItemConnect"
            Me.buttonItemConnect.Text = "Connect"
            Me.buttonItemConnect.Tooltip = "Open a source control project"
            '
            'buttonItemGet
            '
            Me.buttonItemGet.Enabled = False
            Me.buttonItemGet.Name = "buttonItemGet"
            Me.buttonItemGet.Text = "Get"
            Me.buttonItemGet.Tooltip = "Get the latest version of the selected file"
            '
            'buttonItemCheckOut
            '
            Me.buttonItemCheckOut.Enabled = False
            Me.buttonItemCheckOut.Name = "buttonItemCheckOut"
            Me.buttonItemCheckOut.Text = "Check Out"
            Me.buttonItemCheckOut.Tooltip = "Check out the selected file"
            '
            'buttonItemCheckIn
            '
            Me.buttonItemCheckIn.Enabled = False
            Me.buttonItemCheckIn.Name = "buttonItemCheckIn"
            Me.buttonItemCheckIn.Text = "Check In"
            Me.buttonItemCheckIn.Tooltip = "Check in the selected file"
            '
            'buttonItemUndoCheckOut
            '
            Me.buttonItemUndoCheckOut.Enabled = False
            Me.buttonItemUndoCheckOut.Name = "buttonItemUndoCheckOut"
            Me.buttonItemUndoCheckOut.Text = "Undo"
            Me.buttonItemUndoCheckOut.Tooltip = "Undo the check-out of the selected file"
            '
            'buttonItemRefresh
            '
            Me.buttonItemRefresh.Enabled = False
            Me.buttonItemRefresh.Name = "buttonItemRefresh"
            Me.buttonItemRefresh.Text = "Refresh"
            Me.buttonItemRefresh.Tooltip = "Reload the project files and their status"
            '
            'treeViewDirFile
            '
            Me.treeViewDirFile.Dock = System.Windows.Forms.DockStyle.Fill
            Me.treeViewDirFile.HideSelection = False
            Me.treeViewDirFile.Location = New System.Drawing.Point(0, 25)
            Me.treeViewDirFile.Name = "treeViewDirFile"
            Me.treeViewDirFile.Size = New System.Drawing.Size(300, 275)
            Me.treeViewDirFile.TabIndex = 1
            '
            'UserControlFileSCC
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.treeViewDirFile)
            Me.Controls.Add(Me.Toolbar1)
            Me.Name = "UserControlFileSCC"
            Me.Size = New System.Drawing.Size(300, 300)
            CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents Toolbar1 As DevComponents.DotNetBar.Bar
        Friend WithEvents buttonItemSetup As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemConnect As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemGet As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemCheckOut As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemCheckIn As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemUndoCheckOut As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents buttonItemRefresh As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents treeViewDirFile As System.Windows.Forms.TreeView

    End Class

End Namespace
