' Keeps the stored remoting setups in a grid, with one row per setup. Each row's Tag holds a
' ClassRemoteEntry, and its combo cell lists that entry's comma-separated computers.
' LoadRemoteSetting fills the grid from the "Remote" table, and SaveRemoteSetting rewrites that
' table from the grid in row order. The add, edit, delete and move handlers and AddRemote each
' call SaveRemoteSetting, so grid order becomes stored order. The interactive action turns the
' selected row into an Enter-PSSession command line and raises eExecuteStatementAndReturn for the
' host to run; disconnect raises Exit-PSSession instead.
Imports System.Management.Automation
Imports DevComponents.DotNetBar

Public Class UserControlRemote

#Region "Declaration"
    Friend Enum InsertMode
        ConsoleExecute
        ConsoleInsert
        EditorInsert
    End Enum
    ''' <summary>
    ''' Carries a PowerShell statement for the host to run. In this file it is raised only with an
    ''' Enter-PSSession line built by PSSessionCommand or with the literal "Exit-PSSession".
    ''' </summary>
    Public Event eExecuteStatementAndReturn(ByVal code As String)
    ''' <summary>
    ''' Selection handlers enable the Interactive and Disconnect buttons only while this is True.
    ''' The delete, edit and move buttons are enabled regardless of its value.
    ''' </summary>
    Public bInteractive As Boolean = True

#End Region

#Region "Loading And Saving Config"
    ''' <summary>
    ''' Rebuilds the grid from scratch. Each table row is copied into a new ClassRemoteEntry, which
    ''' is stored in the grid row's Tag. A table row that fails to convert or display is logged and
    ''' skipped, and the remaining rows still load.
    ''' </summary>
    Public Sub LoadRemoteSetting()
        DataGridViewXRemote.Rows.Clear()
        Dim row As DataGridViewRow
        row = DataGridViewXRemote.RowTemplate

        Try
            Dim dtSetting As DataSet = PSP.Components.CodeExpansion.Database.GetRemoteDatabase
            ' With no stored setups nothing can be selected, so every row-dependent button is
            ' switched off.
            If dtSetting.Tables("Remote").Rows.Count = 0 Then
                Me.ToolStripButtonDelete.Enabled = False
                Me.ToolStripButtonEdit.Enabled = False
                Me.ToolStripButtonInteractive.Enabled = False
                Me.ToolStripButtonDisconnect.Enabled = False
                Me.ToolStripButtonMoveUp.Enabled = False
                Me.ToolStripButtonMoveDown.Enabled = False
            Else
                For Each dr As DataRow In dtSetting.Tables("Remote").Rows
                    Try
                        Dim re As New ClassRemoteEntry
                        re.SetupName = dr.Item("Name")
                        re.Computers = dr.Item("Computers")
                        re.Username = dr.Item("Username")
                        re.Password = dr.Item("Password")
                        re.Authentication = dr.Item("Authentication")
                        re.Port = dr.Item("Port")
                        re.ThrottleLimit = dr.Item("ThrottleLimit")
                        re.UseSSL = dr.Item("UseSSL")
                        re.Hidecomputername = dr.Item("Hidecomputername")
                        ' SelectIndex remembers which computer was chosen in the combo cell, so
                        ' the same computer can be reselected after a reload.
                        re.SelectIndex = dr.Item("SelectedIndex")

                        Dim ind As Integer = DataGridViewXRemote.Rows.Add
                        DataGridViewXRemote.Rows(ind).Cells(0).Value = re.SetupName
                        DirectCast(DataGridViewXRemote.Rows(ind).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
                        Dim strarr() As String = New String() {","}
                        ' Empty pieces are dropped and each name is trimmed: "srv1, srv2,," gives
                        ' the items "srv1" and "srv2".
                        Dim computers() As String = re.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
                        For Each computer As String In computers
                            DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items.Add(computer.Trim)
                        Next
                        ' An entry with no computers keeps an empty combo cell and gets no
                        ' selection.
                        If DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items.Count > 0 Then
                            ' A stored index of -1, or one past the end of the list, falls back to
                            ' the first computer. For example, three computers with a stored index
                            ' of 5 select item 0, while a stored index of 1 selects the second
                            ' computer.
                            If re.SelectIndex = -1 Or re.SelectIndex >= DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items.Count Then
                                DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Value = DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items(0)
                            Else
                                DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Value = DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items(re.SelectIndex)
                            End If
                        End If
                        ' Saving, editing, moving and command building all read the entry back
                        ' from this Tag, not from the cell text, so the Tag is what holds the
                        ' setup.
                        DataGridViewXRemote.Rows(ind).Tag = re
                        DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
                        DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
                        DataGridViewXRemote.Update()

                    Catch ex As Exception
                        CLog.WriteLog("Error loading remoting configuration :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                Next
                DataGridViewXRemote.Update()
                ' If loading left no row selected, the row-dependent buttons stay disabled until a
                ' selection event turns them on.
                If DataGridViewXRemote.SelectedRows.Count = 0 Then
                    Me.ToolStripButtonDelete.Enabled = False
                    Me.ToolStripButtonEdit.Enabled = False
                    Me.ToolStripButtonInteractive.Enabled = False
                    Me.ToolStripButtonDisconnect.Enabled = False
                    Me.ToolStripButtonMoveUp.Enabled = False
                    Me.ToolStripButtonMoveDown.Enabled = False
                End If
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            CLog.WriteLog("Error loading remoting configuration:" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the data set returned by GetRemoteDatabase and appends one DataRow per grid row, in
    ''' grid order. When bExiting is True, errors are only logged and no message box is shown. A
    ''' grid row whose entry fails to copy is reported and left out, and the remaining rows are
    ''' still written.
    ''' </summary>
    Public Sub SaveRemoteSetting(ByVal bExiting As Boolean)
        Try
            If DataGridViewXRemote.Rows.Count > 0 Then
                Dim dtSetting As DataSet = PSP.Components.CodeExpansion.Database.GetRemoteDatabase
                ' DataSet.Clear empties every table in the set, so the rows appended below are the
                ' only ones it holds afterwards.
                dtSetting.Clear()
                For i As Integer = 0 To DataGridViewXRemote.Rows.Count - 1
                    Try
                        ' Every grid row must carry a ClassRemoteEntry in its Tag. A row without
                        ' one makes the property reads throw, and that row is skipped by the catch
                        ' below.
                        Dim re As ClassRemoteEntry = TryCast(DataGridViewXRemote.Rows(i).Tag, ClassRemoteEntry)
                        Dim dr As DataRow = dtSetting.Tables("Remote").NewRow
                        dr.Item("Name") = re.SetupName
                        dr.Item("Computers") = re.Computers
                        dr.Item("Username") = re.Username
                        dr.Item("Password") = re.Password
                        dr.Item("Authentication") = re.Authentication
                        dr.Item("Port") = re.Port
                        dr.Item("ThrottleLimit") = re.ThrottleLimit
                        dr.Item("UseSSL") = re.UseSSL
                        dr.Item("HideComputerName") = re.Hidecomputername
                        dr.Item("SelectedIndex") = re.SelectIndex
                        dtSetting.Tables("Remote").Rows.Add(dr)
                    Catch ex As Exception
                        If Not bExiting Then MessageBoxEx.Show("Error saving remoting configuration: " + ex.Message, "Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        CLog.WriteLog("Error saving remoting configuration:" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                Next
            Else
                ' An empty grid still clears the data set, so deleting the last setup leaves no
                ' stored rows.
                Dim dtSetting As DataSet = PSP.Components.CodeExpansion.Database.GetRemoteDatabase
                dtSetting.Clear()
            End If

        Catch ex As Exception
            If Not bExiting Then MessageBoxEx.Show("Unable to save remoting conifguration: " + ex.Message, "Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("Unable to save remoting conifguration: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Buttons"
    ''' <summary>
    ''' The names of all existing rows are handed to the setup dialog. A new row is added and saved
    ''' only when the dialog returns an entry; if it returns Nothing, the grid is unchanged.
    ''' </summary>
    Public Sub ToolStripButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAdd.Click
        Dim names As New List(Of String)
        For i As Integer = 0 To DataGridViewXRemote.Rows.Count - 1
            names.Add(TryCast(DataGridViewXRemote.Rows(i).Tag, ClassRemoteEntry).SetupName)
        Next
        Dim d As New dlgRemoteSetup(1)
        Dim re As ClassRemoteEntry = d.AddRemoteSetting(names)
        If Not re Is Nothing Then
            Dim ind As Integer = DataGridViewXRemote.Rows.Add
            DataGridViewXRemote.Rows(ind).Cells(0).Value = re.SetupName
            DirectCast(DataGridViewXRemote.Rows(ind).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
            Dim strarr() As String = New String() {","}
            Dim computers() As String = re.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
            For Each computer As String In computers
                DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items.Add(computer.Trim)
            Next
            ' Items(0) needs the entry to list at least one computer. New rows always start with
            ' the first computer selected.
            DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Value = DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items(0)
            DataGridViewXRemote.Rows(ind).Tag = re
            DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            DataGridViewXRemote.Update()
            SaveRemoteSetting(False)
        End If
    End Sub

    ''' <summary>
    ''' Adds a setup supplied by other code. Nothing is ignored. A name equal to an existing row's
    ''' SetupName throws before the grid is touched. Otherwise the new row is selected, becomes
    ''' _CurrentRemoteRow and is saved at once.
    ''' </summary>
    Public Sub AddRemote(ByVal oClassRemoteEntry As ClassRemoteEntry)
        If Not oClassRemoteEntry Is Nothing Then
            Dim re As ClassRemoteEntry
            For i As Integer = 0 To DataGridViewXRemote.Rows.Count - 1
                re = TryCast(DataGridViewXRemote.Rows(i).Tag, ClassRemoteEntry)
                If re.SetupName = oClassRemoteEntry.SetupName Then
                    Throw New Exception("Configuration name has to be unique.")
                End If
            Next
            Dim ind As Integer = DataGridViewXRemote.Rows.Add
            DataGridViewXRemote.Rows(ind).Cells(0).Value = oClassRemoteEntry.SetupName
            DirectCast(DataGridViewXRemote.Rows(ind).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
            Dim strarr() As String = New String() {","}
            Dim computers() As String = oClassRemoteEntry.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
            For Each computer As String In computers
                DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items.Add(computer.Trim)
            Next
            DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Value = DirectCast(DataGridViewXRemote.Rows(ind).Cells(1), DataGridViewComboBoxCell).Items(0)
            DataGridViewXRemote.Rows(ind).Tag = oClassRemoteEntry
            DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            DataGridViewXRemote.Rows(ind).DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            DataGridViewXRemote.Rows(ind).Selected = True
            _CurrentRemoteRow = DataGridViewXRemote.Rows(ind)
            DataGridViewXRemote.Update()
            SaveRemoteSetting(False)
        End If
    End Sub

    ''' <summary>
    ''' Maps the stored authentication index to the name used for the -Authentication parameter,
    ''' from 0 "Default" to 6 "NegotiateWithImplicitCredential". Any other value, such as 7, returns
    ''' an empty string.
    ''' </summary>
    Private Function authenticationString(ByVal aIndex As Integer) As String
        Dim authenticationNameStr As String = ""
        Select Case aIndex
            Case 0
                authenticationNameStr = "Default"
            Case 1
                authenticationNameStr = "Basic"
            Case 2
                authenticationNameStr = "Credssp"
            Case 3
                authenticationNameStr = "Digest"
            Case 4
                authenticationNameStr = "Kerberos"
            Case 5
                authenticationNameStr = "Negotiate"
            Case 6
                authenticationNameStr = "NegotiateWithImplicitCredential"
        End Select
        Return authenticationNameStr
    End Function

    ''' <summary>
    ''' Asks for confirmation using the name shown in the first selected row, then removes only that
    ''' one row. If no row is selected afterwards, the row-dependent buttons are disabled.
    ''' </summary>
    Private Sub ToolStripButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDelete.Click
        If DataGridViewXRemote.SelectedRows.Count > 0 Then
            If MessageBoxEx.Show("You are about to permanently delete '" + DataGridViewXRemote.SelectedRows(0).Cells(0).EditedFormattedValue + "' from the Remoting Configurations. Continue?", "Delete Remoting Configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                DataGridViewXRemote.Rows.Remove(DataGridViewXRemote.SelectedRows(0))
                If DataGridViewXRemote.SelectedRows.Count = 0 Then
                    Me.ToolStripButtonDelete.Enabled = False
                    Me.ToolStripButtonEdit.Enabled = False
                    Me.ToolStripButtonInteractive.Enabled = False
                    Me.ToolStripButtonDisconnect.Enabled = False
                    Me.ToolStripButtonMoveUp.Enabled = False
                    Me.ToolStripButtonMoveDown.Enabled = False
                End If
            End If
            ' Runs whether the user answered Yes or No, so the data set is rewritten from the grid
            ' in both cases.
            SaveRemoteSetting(False)

            If DataGridViewXRemote.Rows.Count = 0 Then
                _CurrentRemoteRow = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Passes the selected row's entry to the setup dialog together with all row names. On OK the
    ''' row's cells are refreshed from that same entry object, so the grid shows whatever the entry
    ''' holds after the dialog closes.
    ''' </summary>
    Private Sub ToolStripButtonEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonEdit.Click
        If DataGridViewXRemote.SelectedRows.Count > 0 Then
            Dim names As New List(Of String)
            For i As Integer = 0 To DataGridViewXRemote.Rows.Count - 1
                names.Add(TryCast(DataGridViewXRemote.Rows(i).Tag, ClassRemoteEntry).SetupName)
            Next
            Dim d As New dlgRemoteSetup(2)
            Dim re As ClassRemoteEntry = TryCast(DataGridViewXRemote.SelectedRows(0).Tag, ClassRemoteEntry)
            d.EditRemoteSetting(re, names)
            If d.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim nameCell As DataGridViewTextBoxCell = DirectCast(DataGridViewXRemote.SelectedRows(0).Cells(0), DataGridViewTextBoxCell)
                nameCell.Value = re.SetupName
                Dim computerCell As DataGridViewComboBoxCell = DirectCast(DataGridViewXRemote.SelectedRows(0).Cells(1), DataGridViewComboBoxCell)
                Try
                    ' Value is reset before Items is cleared and refilled, so the cell is not left
                    ' holding a computer that is no longer listed.
                    computerCell.Value = ""
                    computerCell.Items.Clear()
                    Dim strarr() As String = New String() {","}
                    Dim computers() As String = re.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
                    For Each computer As String In computers
                        computerCell.Items.Add(computer.Trim)
                    Next

                Catch ex As Exception

                End Try
                ' Applies the same fallback as loading: an index of -1 or one past the end selects
                ' the first computer.
                If computerCell.Items.Count > 0 Then
                    If re.SelectIndex = -1 Or re.SelectIndex >= computerCell.Items.Count Then
                        computerCell.Value = computerCell.Items(0)
                    Else
                        computerCell.Value = computerCell.Items(re.SelectIndex)
                    End If
                End If

                DataGridViewXRemote.Update()
                DataGridViewXRemote.RefreshEdit()
            End If
            ' Saves even when the dialog was not confirmed with OK.
            SaveRemoteSetting(False)
        End If
    End Sub

    ''' <summary>
    ''' PSSessionCommand returns Nothing after showing its own error, and in that case no event is
    ''' raised.
    ''' </summary>
    Private Sub ToolStripButtonInteractive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonInteractive.Click
        If DataGridViewXRemote.SelectedRows.Count > 0 Then
            Dim cmd As String = PSSessionCommand(DataGridViewXRemote.SelectedRows(0))
            If cmd IsNot Nothing Then RaiseEvent eExecuteStatementAndReturn(cmd)
        End If
    End Sub

    ''' <summary>
    ''' Builds the Enter-PSSession command line for a row. Example: computer srv1, port 5986, SSL
    ''' on, empty user name and Authentication 4 give "Enter-PSSession -ComputerName srv1  -Port
    ''' 5986  -Credential(Get-Credential)  -UseSSL  -Authentication Kerberos ". If a step throws,
    ''' the message is shown and Nothing is returned.
    ''' </summary>
    Private Function PSSessionCommand(ByVal row As DataGridViewRow) As String
        Dim c As String = "Enter-PSSession"
        Try
            Dim re As ClassRemoteEntry = TryCast(row.Tag, ClassRemoteEntry)
            ' The emptiness test reads the cell's Value, but the text appended is
            ' EditedFormattedValue, so a computer still being picked in the combo editor is used.
            ' If Value is Nothing, the call throws and the catch below returns Nothing.
            If row.Cells(1).Value.ToString.Trim.Length > 0 Then
                c += " -ComputerName " + row.Cells(1).EditedFormattedValue.ToString + " "
            End If
            If re.Port.Length > 0 Then
                c += " -Port " + re.Port + " "
            End If
            If re.Username.Trim.Length > 0 Then
                ' "<CurrentUser>" appends no -Credential at all, so the session uses the identity
                ' of the running PowerShell host.
                If re.Username.Trim = "<CurrentUser>" Then
                Else
                    ' With a user name but no stored password, only the name is passed to
                    ' -Credential, and PowerShell prompts for the password. storeCredential is
                    ' cleared so that no earlier credential remains.
                    If re.Password.Length = 0 Then
                        storeCredential = Nothing
                        c += " -Credential " + re.Username + " "
                    Else
                        ' The password characters are copied into a SecureString one at a time,
                        ' and each copied character in the StringBuilder is overwritten with a
                        ' null character. The string in re.Password itself is left unchanged.
                        Dim sb As New Text.StringBuilder(re.Password, 256)
                        Dim str As New Security.SecureString()
                        For i As Integer = 0 To sb.Length - 1
                            str.AppendChar(sb(i))
                            sb(i) = vbNullChar
                        Next
                        ' A name without a domain part gets a leading backslash: "admin" becomes
                        ' "\admin", while "dom\admin" is used as it is.
                        If Not re.Username.Contains("\") Then
                            storeCredential = New System.Management.Automation.PSCredential("\" + re.Username, str)
                        Else
                            storeCredential = New System.Management.Automation.PSCredential(re.Username, str)
                        End If
                        ' The command text refers to a variable instead of containing the
                        ' password; the credential object itself is held in storeCredential.
                        c += " -Credential $psplus.PSCredential "
                    End If
                End If
            Else
                ' An empty user name makes the command call Get-Credential, so the user is
                ' prompted for both name and password when it runs.
                storeCredential = Nothing
                c += " -Credential(Get-Credential) "
            End If

            If re.UseSSL Then
                c += " -UseSSL "
            End If
            ' A negative Authentication value leaves out the parameter entirely, so PowerShell's
            ' own default applies.
            If re.Authentication >= 0 Then
                c += " -Authentication " & authenticationString(re.Authentication) & " "
            End If
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message.ToString)
            CLog.WriteLog("Remoting Error: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            c = Nothing
        End Try

        Return c
    End Function

    ''' <summary>
    ''' Runs each time a cell editor appears. For the computer combo, SelectedIndexChanged is
    ''' removed and then added again, so an editing control that is reused is never hooked twice.
    ''' For any other editor the CType throws, and the empty Catch ignores it.
    ''' </summary>
    Private Sub DataGridViewXRemote_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewXRemote.EditingControlShowing
        Try
            Dim cb As System.Windows.Forms.ComboBox = CType(e.Control, ComboBox)
            If Not cb Is Nothing Then
                RemoveHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen position into the entry of the first selected row. It reaches storage only
    ''' at the next SaveRemoteSetting, and loading, editing and moving then use it to reselect that
    ''' computer.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim re As ClassRemoteEntry = TryCast(DataGridViewXRemote.SelectedRows(0).Tag, ClassRemoteEntry)
        re.SelectIndex = CType(sender, ComboBox).SelectedIndex
    End Sub
#End Region

#Region "Context Menu"
    ''' <summary>
    ''' Both add menu items reuse the toolbar handler, so the dialog, the row building and the save
    ''' behave the same as the button.
    ''' </summary>
    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        ToolStripButtonAdd_Click(sender, e)
    End Sub

    Private Sub AddToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem1.Click
        ToolStripButtonAdd_Click(sender, e)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ToolStripButtonDelete_Click(sender, e)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        ToolStripButtonEdit_Click(sender, e)
    End Sub

    Private Sub InteractiveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InteractiveToolStripMenuItem.Click
        If DataGridViewXRemote.SelectedRows.Count > 0 Then
            ' Uses the selected row, as the toolbar button does.
            Dim cmd As String = PSSessionCommand(DataGridViewXRemote.SelectedRows(0))
            If cmd IsNot Nothing Then RaiseEvent eExecuteStatementAndReturn(cmd)
        End If
    End Sub
    ''' <summary>
    ''' Records the event data for the last cell the mouse entered, overwriting the previous one.
    ''' </summary>
    Private Sub dataGridView_CellMouseEnter(ByVal sender As Object, ByVal location As DataGridViewCellEventArgs) Handles DataGridViewXRemote.CellMouseEnter
        mouseLocation = location
    End Sub
#End Region

    ''' <summary>
    ''' Opens the host's help window, then navigates it to the remoting setup page.
    ''' </summary>
    Private Sub ToolStripButtonHelp_Click(sender As Object, e As EventArgs) Handles ToolStripButtonHelp.Click
        _mainapp.ShowHelpWindow()
        _mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/Remoting Configurations/Setup.htm")
    End Sub

    ''' <summary>
    ''' Raised whatever row is selected. Exit-PSSession leaves the current interactive session, so
    ''' no setup data is needed.
    ''' </summary>
    Private Sub EndInteractiveSessionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EndInteractiveSessionToolStripMenuItem.Click
        RaiseEvent eExecuteStatementAndReturn("Exit-PSSession")
    End Sub

    Private Sub ToolStripButtonDisconnect_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDisconnect.Click
        RaiseEvent eExecuteStatementAndReturn("Exit-PSSession")
    End Sub

    Private mouseLocation As DataGridViewCellEventArgs

    ''' <summary>
    ''' Any change of selection turns the row buttons back on, since the grid shows no
    ''' empty-selection state here. The interactive pair is enabled only when bInteractive is True.
    ''' </summary>
    Private Sub DataGridViewXRemote_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewXRemote.SelectionChanged
        Me.ToolStripButtonDelete.Enabled = True
        Me.ToolStripButtonEdit.Enabled = True
        Me.ToolStripButtonMoveUp.Enabled = True
        Me.ToolStripButtonMoveDown.Enabled = True
        If bInteractive Then
            Me.ToolStripButtonInteractive.Enabled = True
            Me.ToolStripButtonDisconnect.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Besides enabling the buttons, this records the entered row as _CurrentRemoteRow, so it
    ''' follows keyboard and mouse navigation.
    ''' </summary>
    Private Sub DataGridViewXRemote_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewXRemote.RowEnter
        Me.ToolStripButtonDelete.Enabled = True
        Me.ToolStripButtonEdit.Enabled = True
        Me.ToolStripButtonMoveUp.Enabled = True
        Me.ToolStripButtonMoveDown.Enabled = True
        If bInteractive Then
            Me.ToolStripButtonInteractive.Enabled = True
            Me.ToolStripButtonDisconnect.Enabled = True
        End If
        _CurrentRemoteRow = DataGridViewXRemote.Rows(e.RowIndex)
    End Sub


    Private Sub MoveUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveUpToolStripMenuItem.Click
        ToolStripButtonMoveUp_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Moves the selected row up by inserting a clone one position higher and removing the
    ''' original, then rebuilds the clone's name and computer cells from the entry in its Tag.
    ''' Example: with the row at index 3 selected, the clone goes to index 2, the original shifts to
    ''' 4 and is removed, and row 2 is rebuilt, selected and saved.
    ''' </summary>
    Private Sub ToolStripButtonMoveUp_Click(sender As Object, e As EventArgs) Handles ToolStripButtonMoveUp.Click
        ' The first row cannot move up, and without a selection nothing happens.
        If DataGridViewXRemote.SelectedRows.Count > 0 AndAlso DataGridViewXRemote.SelectedRows(0).Index > 0 Then
            Dim maxrows As Integer = 0
            Dim indexplace As Integer = 0
            indexplace = DataGridViewXRemote.SelectedRows(0).Index
            maxrows = DataGridViewXRemote.SelectedRows(0).Index - 1
            DataGridViewXRemote.Rows.Insert(maxrows, CType(DataGridViewXRemote.Rows(indexplace).Clone, DataGridViewRow))
            DataGridViewXRemote.Rows.RemoveAt(DataGridViewXRemote.SelectedRows(0).Index)
            Dim re As ClassRemoteEntry = TryCast(DataGridViewXRemote.Rows(maxrows).Tag, ClassRemoteEntry)
            Dim nameCell As DataGridViewTextBoxCell = DirectCast(DataGridViewXRemote.Rows(maxrows).Cells(0), DataGridViewTextBoxCell)
            nameCell.Value = re.SetupName
            Dim computerCell As DataGridViewComboBoxCell = DirectCast(DataGridViewXRemote.Rows(maxrows).Cells(1), DataGridViewComboBoxCell)
            Try
                computerCell.Value = ""
                computerCell.Items.Clear()
                Dim strarr() As String = New String() {","}
                Dim computers() As String = re.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
                For Each computer As String In computers
                    computerCell.Items.Add(computer.Trim)
                Next

            Catch ex As Exception

            End Try
            If computerCell.Items.Count > 0 Then
                If re.SelectIndex = -1 Or re.SelectIndex >= computerCell.Items.Count Then
                    computerCell.Value = computerCell.Items(0)
                Else
                    computerCell.Value = computerCell.Items(re.SelectIndex)
                End If
            End If
            DataGridViewXRemote.Rows(maxrows).Selected = True
            DataGridViewXRemote.Update()
            DataGridViewXRemote.RefreshEdit()
            SaveRemoteSetting(False)
        End If
    End Sub


    Private Sub MoveDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveDownToolStripMenuItem.Click
        ToolStripButtonMoveDown_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Moves the selected row down by lifting its lower neighbour above it. Example: with index 1
    ''' selected, a clone of row 2 is inserted at 1, the selected row shifts to 2 and the old row 2
    ''' shifts to 3 and is removed. Row 1 is then rebuilt from its Tag, and row 2, the originally
    ''' selected setup, is selected and saved.
    ''' </summary>
    Private Sub ToolStripButtonMoveDown_Click(sender As Object, e As EventArgs) Handles ToolStripButtonMoveDown.Click
        ' The last row cannot move down, and without a selection nothing happens.
        If DataGridViewXRemote.SelectedRows.Count > 0 AndAlso DataGridViewXRemote.SelectedRows(0).Index < DataGridViewXRemote.Rows.Count - 1 Then
            Dim maxrows As Integer = 0
            Dim indexplace As Integer = 0
            indexplace = DataGridViewXRemote.SelectedRows(0).Index + 1
            maxrows = DataGridViewXRemote.SelectedRows(0).Index
            DataGridViewXRemote.Rows.Insert(maxrows, CType(DataGridViewXRemote.Rows(indexplace).Clone, DataGridViewRow))
            DataGridViewXRemote.Rows.RemoveAt(indexplace + 1)
            Dim re As ClassRemoteEntry = TryCast(DataGridViewXRemote.Rows(maxrows).Tag, ClassRemoteEntry)
            Dim nameCell As DataGridViewTextBoxCell = DirectCast(DataGridViewXRemote.Rows(maxrows).Cells(0), DataGridViewTextBoxCell)
            nameCell.Value = re.SetupName
            Dim computerCell As DataGridViewComboBoxCell = DirectCast(DataGridViewXRemote.Rows(maxrows).Cells(1), DataGridViewComboBoxCell)
            Try
                computerCell.Value = ""
                computerCell.Items.Clear()

                Dim strarr() As String = New String() {","}
                Dim computers() As String = re.Computers.Split(strarr, StringSplitOptions.RemoveEmptyEntries)
                For Each computer As String In computers
                    computerCell.Items.Add(computer.Trim)
                Next

            Catch ex As Exception

            End Try
            If computerCell.Items.Count > 0 Then
                If re.SelectIndex = -1 Or re.SelectIndex >= computerCell.Items.Count Then
                    computerCell.Value = computerCell.Items(0)
                Else
                    computerCell.Value = computerCell.Items(re.SelectIndex)
                End If
            End If
            DataGridViewXRemote.Rows(indexplace).Selected = True
            DataGridViewXRemote.Update()
            DataGridViewXRemote.RefreshEdit()
            SaveRemoteSetting(False)
        End If
    End Sub

    ''' <summary>
    ''' Selects every row whose name cell equals the given name and makes it _CurrentRemoteRow; with
    ''' several matches, the last one wins. No match leaves the selection unchanged.
    ''' </summary>
    Public Sub SelectRemote(ByVal name As String)
        For Each row As DataGridViewRow In DataGridViewXRemote.Rows
            Dim _nameCell As DataGridViewTextBoxCell = DirectCast(row.Cells(0), DataGridViewTextBoxCell)
            If _nameCell.Value = name Then
                row.Selected = True
                _CurrentRemoteRow = row
                DataGridViewXRemote.Update()
                DataGridViewXRemote.RefreshEdit()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the first row whose name matches and throws when none does. Unlike the delete
    ''' button, it neither asks for confirmation nor calls SaveRemoteSetting, so the data set
    ''' changes only at the next save.
    ''' </summary>
    Public Sub RemoveRemote(ByVal name As String)
        Dim row1 As DataGridViewRow = Nothing
        For Each row As DataGridViewRow In DataGridViewXRemote.Rows
            Dim _nameCell As DataGridViewTextBoxCell = DirectCast(row.Cells(0), DataGridViewTextBoxCell)
            If _nameCell.Value = name Then
                row1 = row
                Exit For
            End If
        Next
        If Not row1 Is Nothing Then
            DataGridViewXRemote.Rows.Remove(row1)
            DataGridViewXRemote.Update()
            DataGridViewXRemote.RefreshEdit()
        Else
            Throw New Exception("Remote configuration not found")
        End If
    End Sub
End Class
