' Fetches a PowerShell command's parameter block from the host application's session, shows it,
' and copies it to the clipboard. The type box chooses cmdlets (index 0) or functions (index 1).
' Opening the name list fills it with Get-Command results of that type, and changing the type
' clears the name. Any non-blank name enables Clone. Clone builds a script that looks up the
' command, passes it to ProxyCommand.GetParamBlock, and shows the returned text. Failures are
' reported either from a Nothing result or from an exception.
Imports DevComponents.DotNetBar
Imports System.Web.HttpUtility
Imports TracerX
Imports System
Imports System.Management.Automation
Imports System.Collections.ObjectModel
Imports Microsoft.PowerShell

Public Class dlgCloneParam


    ''' <summary>
    ''' FindStringExact returns -1 when no item reads exactly "Cmdlet", which leaves the type box
    ''' with no selection.
    ''' </summary>
    Private Sub dlgCloneParam_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Default to Cmdlet.
        Me.ComboBoxExType.SelectedIndex = Me.ComboBoxExType.FindStringExact("Cmdlet")

    End Sub

    Private Sub Clone_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clone_Button.Click
        Dim requestString As String = ""
        Dim result As String = ""

        Try

            ' Only indexes 0 and 1 build a lookup, so these cases must follow the type box's item
            ' order.
            Select Case ComboBoxExType.SelectedIndex
                Case 0
                    ' Single quotes are doubled so the name stays one literal inside a PowerShell
                    ' single-quoted string. The name box's text is used, so typed and picked names both work.
                    requestString = "$cmd = Get-Command -commandType cmdlet '" & Replace(ComboBoxExName.Text, "'", "''") & "';"
                Case 1
                    requestString = "$cmd = Get-Command -commandType function '" & Replace(ComboBoxExName.Text, "'", "''") & "';"
            End Select

            ' The leading semicolon only adds an empty statement. For the cmdlet Get-Item the
            ' script becomes "$cmd = Get-Command -commandType cmdlet
            ' 'Get-Item';;[system.Management.Automation.ProxyCommand]::GetParamBlock($cmd)".
            requestString &= ";[system.Management.Automation.ProxyCommand]::GetParamBlock($cmd)"

            result = GlobalVars._mainApp.ExecuteSilentReturnString(requestString)

            ' A Nothing result is treated as a failed run, so a second silent call reads the
            ' newest PowerShell error message to show to the user.
            If result Is Nothing Then
                result = GlobalVars._mainApp.ExecuteSilentReturnString("$error[0].Message")
                MessageBoxEx.Show(Me, "Error getting parameter block: " & vbCrLf & vbCrLf & result, _
                                  "Clone Parameters", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Me.TextBoxXResult.Text = result
            ' Clipboard.SetText throws on an empty string, so an empty parameter block gets a
            ' message instead of a copy.
            If result <> "" Then
                System.Windows.Forms.Clipboard.SetText(Me.TextBoxXResult.Text)
            Else
                MessageBoxEx.Show(Me, "No parameters found for selected command.", _
                                  "Clone Parameters", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBoxEx.Show(Me, "Error getting parameter block: " & ex.Message, "Clone Parameters", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("Error getting parameter block: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub


    Private Sub ComboBoxExName_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExName.DropDown
        Dim cmd As String = ""
        Dim result As String = ""

        ' Get list of possible cmdlets or functions.
        Dim cmdlets As Collection(Of PSObject) = Nothing

        ' Old entries are removed on every drop-down so that the list matches the type currently
        ' chosen.
        ComboBoxExName.Items.Clear()
        Try

            ' Choose command based on type.
            Select Case ComboBoxExType.SelectedIndex
                Case 0
                    cmd = "Get-Command -commandType cmdlet"
                Case 1
                    cmd = "Get-Command -commandType function"
            End Select
            cmdlets = GlobalVars._mainApp.ExecuteSilent(cmd)

            ' Add all cmdlets to list.
            If Not cmdlets Is Nothing Then
                For Each cmdlet As PSObject In cmdlets
                    ' The object's ToString becomes the item text, which Clone later quotes into
                    ' its Get-Command lookup.
                    ComboBoxExName.Items.Add(cmdlet.ToString)
                Next
            End If
        Catch ex As Exception
            MessageBoxEx.Show(Me, "Error retrieving cmdlets or functions: " & ex.Message, "Clone Parameters", MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)
            CLog.WriteLog("Error retrieving cmdlets or functions: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' This rule is repeated in the TextChanged handler so that picked names and typed names both
    ''' enable Clone.
    ''' </summary>
    Private Sub ComboBoxExName_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExName.SelectedValueChanged
        If ComboBoxExName.Text <> "" Then
            Clone_Button.Enabled = True
        Else
            Clone_Button.Enabled = False
        End If
    End Sub

    Private Sub ComboBoxExName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExName.TextChanged
        If ComboBoxExName.Text <> "" Then
            Clone_Button.Enabled = True
        Else
            Clone_Button.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Clearing the name raises TextChanged, which disables Clone until a name of the new type is
    ''' given.
    ''' </summary>
    Private Sub ComboBoxExType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxExType.SelectedIndexChanged
        ComboBoxExName.Text = ""
    End Sub
End Class
