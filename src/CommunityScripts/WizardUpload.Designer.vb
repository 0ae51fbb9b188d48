Namespace Global.CommunityScripts

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class WizardUpload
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
            Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
            Me.Upload_Button = New System.Windows.Forms.Button()
            Me.Cancel_Button = New System.Windows.Forms.Button()
            Me.LabelFile = New System.Windows.Forms.Label()
            Me.GroupBoxAccount = New System.Windows.Forms.GroupBox()
            Me.LabelUser = New System.Windows.Forms.Label()
            Me.TextBoxUserName = New System.Windows.Forms.TextBox()
            Me.LabelKey = New System.Windows.Forms.Label()
            Me.TextBoxKey = New System.Windows.Forms.TextBox()
            Me.GroupBoxScript = New System.Windows.Forms.GroupBox()
            Me.LabelTitle = New System.Windows.Forms.Label()
            Me.TextBoxTitle = New System.Windows.Forms.TextBox()
            Me.LabelDescription = New System.Windows.Forms.Label()
            Me.TextBoxDescription = New System.Windows.Forms.TextBox()
            Me.LabelStatus = New System.Windows.Forms.Label()
            Me.TableLayoutPanel1.SuspendLayout()
            Me.GroupBoxAccount.SuspendLayout()
            Me.GroupBoxScript.SuspendLayout()
            Me.SuspendLayout()
            '
            'TableLayoutPanel1
            '
            Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TableLayoutPanel1.ColumnCount = 2
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
            Me.TableLayoutPanel1.Controls.Add(Me.Upload_Button, 0, 0)
            Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
            Me.TableLayoutPanel1.Location = New System.Drawing.Point(310, 322)
            Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
            Me.TableLayoutPanel1.RowCount = 1
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
            Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
            Me.TableLayoutPanel1.TabIndex = 4
            '
            'Upload_Button
            '
            Me.Upload_Button.Anchor = System.Windows.Forms.AnchorStyles.None
            Me.Upload_Button.Location = New System.Drawing.Point(3, 3)
            Me.Upload_Button.Name = "Upload_Button"
            Me.Upload_Button.Size = New System.Drawing.Size(67, 23)
            Me.Upload_Button.TabIndex = 0
            Me.Upload_Button.Text = "Upload"
            '
            'Cancel_Button
            '
            Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
            Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
            Me.Cancel_Button.Name = "Cancel_Button"
            Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
            Me.Cancel_Button.TabIndex = 1
            Me.Cancel_Button.Text = "Cancel"
            '
            'LabelFile
            '
            Me.LabelFile.AutoEllipsis = True
            Me.LabelFile.Location = New System.Drawing.Point(12, 9)
            Me.LabelFile.Name = "LabelFile"
            Me.LabelFile.Size = New System.Drawing.Size(444, 20)
            Me.LabelFile.TabIndex = 0
            Me.LabelFile.Text = "Share a script with the community."
            '
            'GroupBoxAccount
            '
            Me.GroupBoxAccount.Controls.Add(Me.LabelUser)
            Me.GroupBoxAccount.Controls.Add(Me.TextBoxUserName)
            Me.GroupBoxAccount.Controls.Add(Me.LabelKey)
            Me.GroupBoxAccount.Controls.Add(Me.TextBoxKey)
            Me.GroupBoxAccount.Location = New System.Drawing.Point(15, 35)
            Me.GroupBoxAccount.Name = "GroupBoxAccount"
            Me.GroupBoxAccount.Size = New System.Drawing.Size(441, 80)
            Me.GroupBoxAccount.TabIndex = 1
            Me.GroupBoxAccount.TabStop = False
            Me.GroupBoxAccount.Text = "Community account"
            '
            'LabelUser
            '
            Me.LabelUser.AutoSize = True
            Me.LabelUser.Location = New System.Drawing.Point(10, 22)
            Me.LabelUser.Name = "LabelUser"
            Me.LabelUser.Size = New System.Drawing.Size(61, 13)
            Me.LabelUser.TabIndex = 0
            Me.LabelUser.Text = "User name:"
            '
            'TextBoxUserName
            '
            Me.TextBoxUserName.Location = New System.Drawing.Point(110, 19)
            Me.TextBoxUserName.Name = "TextBoxUserName"
            Me.TextBoxUserName.Size = New System.Drawing.Size(316, 20)
            Me.TextBoxUserName.TabIndex = 1
            '
            'LabelKey
            '
            Me.LabelKey.AutoSize = True
            Me.LabelKey.Location = New System.Drawing.Point(10, 50)
            Me.LabelKey.Name = "LabelKey"
            Me.LabelKey.Size = New System.Drawing.Size(64, 13)
            Me.LabelKey.TabIndex = 2
            Me.LabelKey.Text = "Upload key:"
            '
            'TextBoxKey
            '
            Me.TextBoxKey.Location = New System.Drawing.Point(110, 47)
            Me.TextBoxKey.Name = "TextBoxKey"
            Me.TextBoxKey.Size = New System.Drawing.Size(316, 20)
            Me.TextBoxKey.TabIndex = 3
            Me.TextBoxKey.UseSystemPasswordChar = True
            '
            'GroupBoxScript
            '
            Me.GroupBoxScript.Controls.Add(Me.LabelTitle)
            Me.GroupBoxScript.Controls.Add(Me.TextBoxTitle)
            Me.GroupBoxScript.Controls.Add(Me.LabelDescription)
            Me.GroupBoxScript.Controls.Add(Me.TextBoxDescription)
            Me.GroupBoxScript.Location = New System.Drawing.Point(15, 121)
            Me.GroupBoxScript.Name = "GroupBoxScript"
            Me.GroupBoxScript.Size = New System.Drawing.Size(441, 170)
            Me.GroupBoxScript.TabIndex = 2
            Me.GroupBoxScript.TabStop = False
            Me.GroupBoxScript.Text = "Script"
            '
            'LabelTitle
            '
            Me.LabelTitle.AutoSize = True
            Me.LabelTitle.Location = New System.Drawing.Point(10, 22)
            Me.LabelTitle.Name = "LabelTitle"
            Me.LabelTitle.Size = New System.Drawing.Size(30, 13)
            Me.LabelTitle.TabIndex = 0
            Me.LabelTitle.Text = "Title:"
            '
            'TextBoxTitle
            '
            Me.TextBoxTitle.Location = New System.Drawing.Point(110, 19)
            Me.TextBoxTitle.Name = "TextBoxTitle"
            Me.TextBoxTitle.Size = New System.Drawing.Size(316, 20)
            Me.TextBoxTitle.TabIndex = 1
            '
            'LabelDescription
            '
            Me.LabelDescription.AutoSize = True
            Me.LabelDescription.Location = New System.Drawing.Point(10, 50)
            Me.LabelDescription.Name = "LabelDescription"
            Me.LabelDescription.Size = New System.Drawing.Size(63, 13)
            Me.LabelDescription.TabIndex = 2
            Me.LabelDescription.Text = "Description:"
            '
            'TextBoxDescription
            '
            Me.TextBoxDescription.Location = New System.Drawing.Point(110, 47)
            Me.TextBoxDescription.Multiline = True
            Me.TextBoxDescription.Name = "TextBoxDescription"
            Me.TextBoxDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.TextBoxDescription.Size = New System.Drawing.Size(316, 110)
            Me.TextBoxDescription.TabIndex = 3
            '
            'LabelStatus
            '
            Me.LabelStatus.AutoEllipsis = True
            Me.LabelStatus.Location = New System.Drawing.Point(12, 297)
            Me.LabelStatus.Name = "LabelStatus"
            Me.LabelStatus.Size = New System.Drawing.Size(444, 20)
            Me.LabelStatus.TabIndex = 3
            '
            'WizardUpload
            '
            Me.AcceptButton = Me.Upload_Button
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.CancelButton = Me.Cancel_Button
            Me.ClientSize = New System.Drawing.Size(468, 363)
            Me.Controls.Add(Me.LabelFile)
            Me.Controls.Add(Me.GroupBoxAccount)
            Me.Controls.Add(Me.GroupBoxScript)
            Me.Controls.Add(Me.LabelStatus)
            Me.Controls.Add(Me.TableLayoutPanel1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "WizardUpload"
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Submit Script"
            Me.TableLayoutPanel1.ResumeLayout(False)
            Me.GroupBoxAccount.ResumeLayout(False)
            Me.GroupBoxAccount.PerformLayout()
            Me.GroupBoxScript.ResumeLayout(False)
            Me.GroupBoxScript.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents Upload_Button As System.Windows.Forms.Button
        Friend WithEvents Cancel_Button As System.Windows.Forms.Button
        Friend WithEvents LabelFile As System.Windows.Forms.Label
        Friend WithEvents GroupBoxAccount As System.Windows.Forms.GroupBox
        Friend WithEvents LabelUser As System.Windows.Forms.Label
        Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
        Friend WithEvents LabelKey As System.Windows.Forms.Label
        Friend WithEvents TextBoxKey As System.Windows.Forms.TextBox
        Friend WithEvents GroupBoxScript As System.Windows.Forms.GroupBox
        Friend WithEvents LabelTitle As System.Windows.Forms.Label
        Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
        Friend WithEvents LabelDescription As System.Windows.Forms.Label
        Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
        Friend WithEvents LabelStatus As System.Windows.Forms.Label

    End Class

End Namespace
