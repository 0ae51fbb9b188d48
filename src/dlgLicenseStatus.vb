Imports System.ComponentModel

Public Class dlgLicenseStatus

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgLicenseStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Version and description come from the assembly info, so the label follows the built
        ' assembly.
        lblProductNameVersion.Text = String.Format("PowerShellPlus Professional Edition (x86) ({0}) {1} ", My.Application.Info.Version.ToString, My.Application.Info.Description.ToString)
        lblCopyright.Text = Chr(169) & " 2016 Melretro, Inc., All Rights Reserved."
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        _mainapp.openWebPage("http://www.vendor.example/Products/PowerShell/")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Retry marks that this link closed the dialog, as distinct from Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub
End Class
