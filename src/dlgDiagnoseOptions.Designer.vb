<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDiagnoseOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgDiagnoseOptions))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxEditorPersist = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBW = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAlias = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRecent = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHistory = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRestoreAllSettings = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDockingDefault = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLog = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonMTA = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSTA = New System.Windows.Forms.RadioButton()
        Me.CheckBoxDeleteCachedHelp = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMTM = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDeleteCacheAll = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCOM = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCmdlet = New System.Windows.Forms.CheckBox()
        Me.CheckBoxWMI = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxProfile = New System.Windows.Forms.CheckBox()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(278, 12)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(350, 12)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(2)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxEditorPersist)
        Me.GroupBox1.Controls.Add(Me.CheckBoxBW)
        Me.GroupBox1.Controls.Add(Me.CheckBoxAlias)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRecent)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHistory)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRestoreAllSettings)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDockingDefault)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 59)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(407, 99)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Personal Settings"
        '
        'CheckBoxEditorPersist
        '
        Me.CheckBoxEditorPersist.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxEditorPersist.Location = New System.Drawing.Point(4, 58)
        Me.CheckBoxEditorPersist.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxEditorPersist.Name = "CheckBoxEditorPersist"
        Me.CheckBoxEditorPersist.Size = New System.Drawing.Size(152, 31)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxEditorPersist, New DevComponents.DotNetBar.SuperTooltipInfo("Delete all bookmarks, breakpoints, code folding", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxEditorPersist.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxEditorPersist.TabIndex = 2
        Me.CheckBoxEditorPersist.Text = "Delete all bookmarks, breakpoints, code folding settings"
        Me.CheckBoxEditorPersist.UseVisualStyleBackColor = True
        '
        'CheckBoxBW
        '
        Me.CheckBoxBW.AutoSize = True
        Me.CheckBoxBW.Location = New System.Drawing.Point(183, 79)
        Me.CheckBoxBW.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxBW.Name = "CheckBoxBW"
        Me.CheckBoxBW.Size = New System.Drawing.Size(131, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxBW, New DevComponents.DotNetBar.SuperTooltipInfo("Manage Black and White Lists", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxBW.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxBW.TabIndex = 6
        Me.CheckBoxBW.Text = "Delete black/white list"
        Me.CheckBoxBW.UseVisualStyleBackColor = True
        '
        'CheckBoxAlias
        '
        Me.CheckBoxAlias.AutoSize = True
        Me.CheckBoxAlias.Location = New System.Drawing.Point(183, 58)
        Me.CheckBoxAlias.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAlias.Name = "CheckBoxAlias"
        Me.CheckBoxAlias.Size = New System.Drawing.Size(168, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxAlias, New DevComponents.DotNetBar.SuperTooltipInfo("Delete Custom Alias Definitions", My.Resources.Messages.txtTrial3, "There is an option in PowerShellPlus to remember all alias definitions and auto" & _
                        "matically reapply them." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Check this box to delete the list of custom alias de" & _
                        "finitions.", My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxAlias.TabIndex = 5
        Me.CheckBoxAlias.Text = "Delete custom alias definitions"
        Me.CheckBoxAlias.UseVisualStyleBackColor = True
        '
        'CheckBoxRecent
        '
        Me.CheckBoxRecent.AutoSize = True
        Me.CheckBoxRecent.Location = New System.Drawing.Point(183, 37)
        Me.CheckBoxRecent.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxRecent.Name = "CheckBoxRecent"
        Me.CheckBoxRecent.Size = New System.Drawing.Size(121, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxRecent, New DevComponents.DotNetBar.SuperTooltipInfo("Delete recent list", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxRecent.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxRecent.TabIndex = 4
        Me.CheckBoxRecent.Text = "Delete recent file list"
        Me.CheckBoxRecent.UseVisualStyleBackColor = True
        '
        'CheckBoxHistory
        '
        Me.CheckBoxHistory.AutoSize = True
        Me.CheckBoxHistory.Location = New System.Drawing.Point(183, 17)
        Me.CheckBoxHistory.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxHistory.Name = "CheckBoxHistory"
        Me.CheckBoxHistory.Size = New System.Drawing.Size(90, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxHistory, New DevComponents.DotNetBar.SuperTooltipInfo("Delete Command History", My.Resources.Messages.txtTrial3, "PowerShellPlus keeps a list of commands you entered, your command history list." & _
                        " To start with a new blank list, check this box.", My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxHistory.TabIndex = 3
        Me.CheckBoxHistory.Text = "Delete history"
        Me.CheckBoxHistory.UseVisualStyleBackColor = True
        '
        'CheckBoxRestoreAllSettings
        '
        Me.CheckBoxRestoreAllSettings.AutoSize = True
        Me.CheckBoxRestoreAllSettings.Location = New System.Drawing.Point(4, 17)
        Me.CheckBoxRestoreAllSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxRestoreAllSettings.Name = "CheckBoxRestoreAllSettings"
        Me.CheckBoxRestoreAllSettings.Size = New System.Drawing.Size(152, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxRestoreAllSettings, New DevComponents.DotNetBar.SuperTooltipInfo("Delete all personal settings", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxRestoreAllSettings.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxRestoreAllSettings.TabIndex = 0
        Me.CheckBoxRestoreAllSettings.Text = "Delete all personal settings"
        Me.CheckBoxRestoreAllSettings.UseVisualStyleBackColor = True
        '
        'CheckBoxDockingDefault
        '
        Me.CheckBoxDockingDefault.AutoSize = True
        Me.CheckBoxDockingDefault.Location = New System.Drawing.Point(4, 37)
        Me.CheckBoxDockingDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDockingDefault.Name = "CheckBoxDockingDefault"
        Me.CheckBoxDockingDefault.Size = New System.Drawing.Size(144, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxDockingDefault, New DevComponents.DotNetBar.SuperTooltipInfo("Delete custom docking settings", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxDockingDefault.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxDockingDefault.TabIndex = 1
        Me.CheckBoxDockingDefault.Text = "Restore docking defaults"
        Me.CheckBoxDockingDefault.UseVisualStyleBackColor = True
        '
        'CheckBoxLog
        '
        Me.CheckBoxLog.AutoSize = True
        Me.CheckBoxLog.Checked = True
        Me.CheckBoxLog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLog.Location = New System.Drawing.Point(183, 16)
        Me.CheckBoxLog.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxLog.Name = "CheckBoxLog"
        Me.CheckBoxLog.Size = New System.Drawing.Size(138, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxLog, New DevComponents.DotNetBar.SuperTooltipInfo("Enable Log", My.Resources.Messages.txtTrial3, "To diagnose problems, PowerShellPlus can write a log file. Check this box to crea" & _
                        "te the log file, then send it to customer support.", My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxLog.TabIndex = 1
        Me.CheckBoxLog.Text = "Enable bug tracking log"
        Me.CheckBoxLog.UseVisualStyleBackColor = True
        Me.CheckBoxLog.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonMTA)
        Me.GroupBox2.Controls.Add(Me.RadioButtonSTA)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDeleteCachedHelp)
        Me.GroupBox2.Controls.Add(Me.CheckBoxMTM)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDeleteCacheAll)
        Me.GroupBox2.Controls.Add(Me.CheckBoxCOM)
        Me.GroupBox2.Controls.Add(Me.CheckBoxCmdlet)
        Me.GroupBox2.Controls.Add(Me.CheckBoxWMI)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 162)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(407, 106)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Application Settings"
        '
        'RadioButtonMTA
        '
        Me.RadioButtonMTA.AutoSize = True
        Me.RadioButtonMTA.Location = New System.Drawing.Point(256, 80)
        Me.RadioButtonMTA.Name = "RadioButtonMTA"
        Me.RadioButtonMTA.Size = New System.Drawing.Size(48, 17)
        Me.RadioButtonMTA.TabIndex = 7
        Me.RadioButtonMTA.Text = "MTA"
        Me.RadioButtonMTA.UseVisualStyleBackColor = True
        '
        'RadioButtonSTA
        '
        Me.RadioButtonSTA.AutoSize = True
        Me.RadioButtonSTA.Location = New System.Drawing.Point(204, 80)
        Me.RadioButtonSTA.Name = "RadioButtonSTA"
        Me.RadioButtonSTA.Size = New System.Drawing.Size(46, 17)
        Me.RadioButtonSTA.TabIndex = 6
        Me.RadioButtonSTA.Text = "STA"
        Me.RadioButtonSTA.UseVisualStyleBackColor = True
        '
        'CheckBoxDeleteCachedHelp
        '
        Me.CheckBoxDeleteCachedHelp.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxDeleteCachedHelp.Location = New System.Drawing.Point(4, 58)
        Me.CheckBoxDeleteCachedHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDeleteCachedHelp.Name = "CheckBoxDeleteCachedHelp"
        Me.CheckBoxDeleteCachedHelp.Size = New System.Drawing.Size(152, 31)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxDeleteCachedHelp, New DevComponents.DotNetBar.SuperTooltipInfo("Delete cached Help Reference topics", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxDeleteCachedHelp.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxDeleteCachedHelp.TabIndex = 2
        Me.CheckBoxDeleteCachedHelp.Text = "Delete cached Help Reference topics"
        Me.CheckBoxDeleteCachedHelp.UseVisualStyleBackColor = True
        '
        'CheckBoxMTM
        '
        Me.CheckBoxMTM.AutoSize = True
        Me.CheckBoxMTM.Location = New System.Drawing.Point(183, 58)
        Me.CheckBoxMTM.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxMTM.Name = "CheckBoxMTM"
        Me.CheckBoxMTM.Size = New System.Drawing.Size(188, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxMTM, New DevComponents.DotNetBar.SuperTooltipInfo("Manually manage Apartment State", My.Resources.Messages.txtTrial3, "Check this option to specify which ApartmentState you want to PowerShell to use" & _
                        " or leave this unchecked to have Windows PowerShell load the default ApartmentSt" & _
                        "ate.", My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxMTM.TabIndex = 5
        Me.CheckBoxMTM.Text = "Manually manage ApartmentState "
        Me.CheckBoxMTM.UseVisualStyleBackColor = True
        '
        'CheckBoxDeleteCacheAll
        '
        Me.CheckBoxDeleteCacheAll.AutoSize = True
        Me.CheckBoxDeleteCacheAll.Location = New System.Drawing.Point(4, 17)
        Me.CheckBoxDeleteCacheAll.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDeleteCacheAll.Name = "CheckBoxDeleteCacheAll"
        Me.CheckBoxDeleteCacheAll.Size = New System.Drawing.Size(133, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxDeleteCacheAll, New DevComponents.DotNetBar.SuperTooltipInfo("Clear all caches", My.Resources.Messages.txtTrial3, "Check this box to clear all cached data including WMI, COM and PowerShell. ", My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxDeleteCacheAll.TabIndex = 0
        Me.CheckBoxDeleteCacheAll.Text = "Delete all cached data"
        Me.CheckBoxDeleteCacheAll.UseVisualStyleBackColor = True
        '
        'CheckBoxCOM
        '
        Me.CheckBoxCOM.AutoSize = True
        Me.CheckBoxCOM.Location = New System.Drawing.Point(183, 17)
        Me.CheckBoxCOM.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCOM.Name = "CheckBoxCOM"
        Me.CheckBoxCOM.Size = New System.Drawing.Size(143, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxCOM, New DevComponents.DotNetBar.SuperTooltipInfo("Delete COM Information", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxCOM.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxCOM.TabIndex = 3
        Me.CheckBoxCOM.Text = "Delete cached COM info"
        Me.CheckBoxCOM.UseVisualStyleBackColor = True
        '
        'CheckBoxCmdlet
        '
        Me.CheckBoxCmdlet.AutoSize = True
        Me.CheckBoxCmdlet.Location = New System.Drawing.Point(4, 37)
        Me.CheckBoxCmdlet.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCmdlet.Name = "CheckBoxCmdlet"
        Me.CheckBoxCmdlet.Size = New System.Drawing.Size(151, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxCmdlet, New DevComponents.DotNetBar.SuperTooltipInfo("Delete Cmdlet Cache", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxCmdlet.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxCmdlet.TabIndex = 1
        Me.CheckBoxCmdlet.Text = "Delete cached Cmdlet info"
        Me.CheckBoxCmdlet.UseVisualStyleBackColor = True
        '
        'CheckBoxWMI
        '
        Me.CheckBoxWMI.AutoSize = True
        Me.CheckBoxWMI.Location = New System.Drawing.Point(183, 37)
        Me.CheckBoxWMI.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxWMI.Name = "CheckBoxWMI"
        Me.CheckBoxWMI.Size = New System.Drawing.Size(142, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxWMI, New DevComponents.DotNetBar.SuperTooltipInfo("Delete WMI Cache", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxWMI.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxWMI.TabIndex = 4
        Me.CheckBoxWMI.Text = "Delete cached WMI info"
        Me.CheckBoxWMI.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBoxLog)
        Me.GroupBox3.Controls.Add(Me.CheckBoxProfile)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 271)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(407, 41)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Diagnose Settings"
        '
        'CheckBoxProfile
        '
        Me.CheckBoxProfile.AutoSize = True
        Me.CheckBoxProfile.Location = New System.Drawing.Point(4, 17)
        Me.CheckBoxProfile.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxProfile.Name = "CheckBoxProfile"
        Me.CheckBoxProfile.Size = New System.Drawing.Size(96, 17)
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxProfile, New DevComponents.DotNetBar.SuperTooltipInfo("Skip Profiles", My.Resources.Messages.txtTrial3, resources.GetString("CheckBoxProfile.SuperTooltip"), My.Resources.Resources.about, Nothing, CType(16, DevComponents.DotNetBar.eTooltipColor), True, False, New System.Drawing.Size(0, 0)))
        Me.CheckBoxProfile.TabIndex = 0
        Me.CheckBoxProfile.Text = "Skip all profiles"
        Me.CheckBoxProfile.UseVisualStyleBackColor = True
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Cancel_Button)
        Me.Panel1.Controls.Add(Me.OK_Button)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 330)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(425, 43)
        Me.Panel1.TabIndex = 5
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(9, 9)
        Me.LabelX1.Margin = New System.Windows.Forms.Padding(2)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(407, 42)
        Me.LabelX1.TabIndex = 6
        Me.LabelX1.Text = "You invoked this dialog by pressing SHIFT during startup. This dialog enables you" & _
            " to control startup and maintenance settings. Please select one or more s" & _
            "ettings below."
        Me.LabelX1.WordWrap = True
        '
        'dlgDiagnoseOptions
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(425, 373)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgDiagnoseOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PowerShell Plus - Manage Startup"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxDockingDefault As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHistory As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLog As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxCOM As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCmdlet As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxWMI As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxProfile As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRestoreAllSettings As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDeleteCacheAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRecent As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBW As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlias As System.Windows.Forms.CheckBox
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents CheckBoxMTM As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxEditorPersist As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents CheckBoxDeleteCachedHelp As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonMTA As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSTA As System.Windows.Forms.RadioButton

End Class
