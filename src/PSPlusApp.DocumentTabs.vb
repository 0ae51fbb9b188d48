' Manages the main dock bar's tabs: what happens when the user switches tabs and when a tab
' closes. On a switch, the handler records the new tab and handles the New placeholder tab by
' creating an untitled document and cancelling the switch. For every other tab it enables or
' disables ribbon commands and moves the one shared console control `ct` between the full Console
' tab and the mini console panel. Before hiding the mini console bar, it saves that bar's
' visibility and auto-hide state in consoleMVisable and consoleMAutoHide, and it restores them
' when the user leaves the Console tab. On close, the closing handler protects the Console tab and
' any document being debugged. It lists backup files in releasedoc, asks whether to save changes,
' disposes the tab and then picks the next tab to select by its position relative to newtab.
Imports System.Management.Automation
Imports TracerX
Imports SyntaxEditor = ActiproSoftware.SyntaxEditor
Imports DevComponents.DotNetBar
Imports DevComponents.TreeGX
Imports DevComponents.DotNetBar.Metro
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Activities.Debugger
Imports System.Web.UI.Design
Imports System.Net.Mail
Imports System.Timers
Imports PSP.Components
Imports PSP.FindAndReplace

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "BarMainApp"

    ''' <summary>
    ''' Handles every tab switch. All exits, including the early Returns and the cancelled New-tab
    ''' path, pass through the Finally block, so layout is resumed and recalculated and
    ''' TimerSetFocus is started once per event.
    ''' </summary>
    Private Sub BarMainApp_DockTabChange(sender As Object, e As DockTabChangeEventArgs) Handles BarMainApp.DockTabChange
        Try
            'requery tab changes
            GlobalVars._CurrentTab = e.NewTab
            ' Cleared first so that _CurrentEditor holds an editor only when the new tab's first
            ' child turns out to be a UserControlEditorBase further down.
            GlobalVars._CurrentEditor = Nothing

            'don't want to react to tab change stuff at shutdown
            If GlobalVars._isExiting Then
                Return
            End If
            'if we try to go back to the getting started panel and its turned off, go back to Console
            If e.OldTab Is DockContainerItemGettingStarted AndAlso DockContainerItemGettingStarted.Visible = False Then
                ' Layout is suspended around the reselection of the Console tab so the bar redraws
                ' once after the switch.
                Me.BarMainApp.SuspendLayout()
                Me.BarMainApp.SelectedDockContainerItem = DockContainerItemConsole

                Me.BarMainApp.ResumeLayout()
                Return
            End If
            ' All three containers are suspended because the console control may be removed from
            ' one and added to the other. The Finally block resumes them.
            Me.BarMainApp.SuspendLayout()
            Me.PanelDockContainerConsole.SuspendLayout()
            Me.PanelConsoleM.SuspendLayout()
            'selecting New tab creates a new document
            If e.NewTab Is newtab Then
                'disable console working area
                BarMainApp.CanHide = False
                ' The find/replace window is hidden only when the user comes from a real tab.
                ' Clicking New again while New is the old tab leaves it alone.
                If e.OldTab IsNot Nothing AndAlso e.OldTab IsNot newtab Then
                    If UserControlEditorBase.findReplaceForm IsNot Nothing Then
                        UserControlEditorBase.findReplaceForm.Hide()
                    End If
                End If

                ' This inner suspend is matched by the resume just below it. The outer suspend
                ' from before is still matched by the Finally block.
                Me.BarMainApp.SuspendLayout()
                Try
                    ' The counter only grows during the session, so each untitled name is unique.
                    ' On the third click of New, the title is the Untitled resource text followed
                    ' by "3".
                    newdocCount += 1
                    CreateDoc(".ps1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)


                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
                Me.BarMainApp.ResumeLayout()
                ' Cancelling keeps the New placeholder tab from becoming the selected tab.
                e.Cancel = True
                Return
            End If
            ' Tabs are matched by their Name string, so renaming these dock items in the designer
            ' would send them to the final Else branch.
            If e.NewTab.Name = "DockContainerItemConsole" Then
                BarMainApp.CanHide = False
                ButtonItemSaveFile.Enabled = False
                ButtonItemSaveAs.Enabled = False
                ButtonItemSaveAll.Enabled = False
                ' Moves the single console control from the mini panel into the Console tab.
                ' isEmbedConsole = False records that it now lives in the tab rather than in
                ' PanelConsoleM.
                Me.PanelConsoleM.Controls.Remove(ct)
                Me.PanelDockContainerConsole.Controls.Add(ct)

                ct.isEmbedConsole = False

                ButtonItemMinimode.Enabled = True
                ButtonItemCut.Enabled = False
                ButtonItemCopy.Enabled = True
                ButtonItemFind.Enabled = False
                ButtonItemReplace.Enabled = False
                ButtonItemFormat.Enabled = False
                ButtonItemTabtoSpace.Enabled = False

                ButtonItemEmailScript.Enabled = False
                ButtonItemPublishScript.Enabled = False
                ButtonItemSubmitScript.Enabled = False
                ButtonItemUndo.Enabled = False
                ButtonItemRedo.Enabled = False
                'printing
                Button_MainMenu_Print.Enabled = False
                Button_PrintMenu_Print.Enabled = False
                Button_PrintMenu_PrintPreview.Enabled = False
                Button_PrintMenu_QuickPrint.Enabled = False
                UserControlSnippets.EnableInsert(False)
                If _ActiveEditor IsNot Nothing Then
                    _ActiveEditor.HideMenu()
                    _ActiveEditor = Nothing
                End If
                ' Only Home, View and Collaborate make sense without an editor. Any other selected
                ' ribbon tab is switched back to Home.
                If Not (Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemHome) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemView) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemCollaborate)) Then
                    RibbonControlPSP.SelectedRibbonTabItem = RibbonTabItemHome
                End If
                ButtonItemConsole.Enabled = False
                ' The mini console bar's AutoHide and Visible state are saved before it is hidden,
                ' so that leaving the Console tab can restore them. If the panel's grandparent is
                ' not a Bar, TryCast yields Nothing and the property read throws into the outer
                ' Catch.
                Dim tempbar As DevComponents.DotNetBar.Bar = TryCast(Me.PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar)
                consoleMAutoHide = tempbar.AutoHide
                consoleMVisable = tempbar.Visible
                ToggleBar(PanelConsoleM, False)
            ElseIf e.NewTab.Name = "DockContainerItemWeb" Then

                ' The Web tab disables saving and editing commands but keeps printing enabled,
                ' unlike Getting Started.
                ButtonItemSaveFile.Enabled = False
                ButtonItemSaveAs.Enabled = False
                ButtonItemSaveAll.Enabled = False

                ButtonItemMinimode.Enabled = False
                ButtonItemCut.Enabled = True
                ButtonItemCut.Enabled = False
                ButtonItemCopy.Enabled = False
                ButtonItemFind.Enabled = False
                ButtonItemReplace.Enabled = False
                ButtonItemFormat.Enabled = False
                ButtonItemTabtoSpace.Enabled = False
                BarMainApp.CanHide = True
                ' ct is moved back only when it currently sits in the Console tab, so repeated
                ' switches between non-console tabs don't remove and re-add it.
                If Not ct.isEmbedConsole Then

                    Me.PanelDockContainerConsole.Controls.Remove(ct)
                    Me.PanelConsoleM.Controls.Add(ct)
                    ct.isEmbedConsole = True
                End If
                ButtonItemEmailScript.Enabled = False
                ButtonItemPublishScript.Enabled = False
                ButtonItemSubmitScript.Enabled = False
                UserControlSnippets.EnableInsert(False)
                ButtonItemUndo.Enabled = False
                ButtonItemRedo.Enabled = False
                'printing
                Button_MainMenu_Print.Enabled = True
                Button_PrintMenu_Print.Enabled = True
                Button_PrintMenu_PrintPreview.Enabled = True
                Button_PrintMenu_QuickPrint.Enabled = True
                If _ActiveEditor IsNot Nothing Then
                    _ActiveEditor.HideMenu()
                    _ActiveEditor = Nothing
                End If
                If Not (Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemHome) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemView) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemCollaborate)) Then
                    RibbonControlPSP.SelectedRibbonTabItem = RibbonTabItemHome
                End If
                ButtonItemConsole.Enabled = True
                ' The mini console is restored only when leaving the Console tab, and only if it
                ' was shown or auto-hidden before. For example, Visible False with AutoHide True
                ' brings the bar back with AutoHide set to True again.
                If e.OldTab.Name = "DockContainerItemConsole" Then
                    If consoleMVisable Or consoleMAutoHide Then
                        ToggleBar(PanelConsoleM, True)
                        Dim tempbar As DevComponents.DotNetBar.Bar = TryCast(Me.PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar)
                        tempbar.AutoHide = consoleMAutoHide

                    End If
                End If
            ElseIf e.NewTab.Name = "DockContainerItemGettingStarted" Then

                ' Getting Started gets the same setup as the Web tab, except that printing stays
                ' disabled.
                ButtonItemSaveFile.Enabled = False
                ButtonItemSaveAs.Enabled = False
                ButtonItemSaveAll.Enabled = False

                ButtonItemMinimode.Enabled = False
                ButtonItemCut.Enabled = True
                ButtonItemCut.Enabled = False
                ButtonItemCopy.Enabled = False
                ButtonItemFind.Enabled = False
                ButtonItemReplace.Enabled = False
                ButtonItemFormat.Enabled = False
                ButtonItemTabtoSpace.Enabled = False
                BarMainApp.CanHide = True
                If Not ct.isEmbedConsole Then
                    Me.PanelDockContainerConsole.Controls.Remove(ct)
                    Me.PanelConsoleM.Controls.Add(ct)
                    ct.isEmbedConsole = True
                End If
                ButtonItemEmailScript.Enabled = False
                ButtonItemPublishScript.Enabled = False
                ButtonItemSubmitScript.Enabled = False
                UserControlSnippets.EnableInsert(False)
                ButtonItemUndo.Enabled = False
                ButtonItemRedo.Enabled = False
                'printing
                Button_MainMenu_Print.Enabled = False
                Button_PrintMenu_Print.Enabled = False
                Button_PrintMenu_PrintPreview.Enabled = False
                Button_PrintMenu_QuickPrint.Enabled = False
                If _ActiveEditor IsNot Nothing Then
                    _ActiveEditor.HideMenu()
                    _ActiveEditor = Nothing
                End If

                If Not (Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemHome) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemView) Or Object.Equals(RibbonControlPSP.SelectedRibbonTabItem, RibbonTabItemCollaborate)) Then
                    RibbonControlPSP.SelectedRibbonTabItem = RibbonTabItemHome
                End If
                ButtonItemConsole.Enabled = True
                If e.OldTab.Name = "DockContainerItemConsole" Then
                    If consoleMVisable Or consoleMAutoHide Then
                        ToggleBar(PanelConsoleM, True)
                        Dim tempbar As DevComponents.DotNetBar.Bar = TryCast(Me.PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar)
                        tempbar.AutoHide = consoleMAutoHide

                    End If
                End If
            Else

                ' Any other tab is treated as a document tab. These defaults apply before the
                ' checks below, which may enable more commands.
                ButtonItemMinimode.Enabled = False
                ButtonItemCut.Enabled = True
                UserControlSnippets.EnableInsert(True)
                ButtonItemUndo.Enabled = True
                ButtonItemRedo.Enabled = True
                Button_MainMenu_Print.Enabled = True 'printing
                Button_PrintMenu_Print.Enabled = True
                Button_PrintMenu_PrintPreview.Enabled = True
                Button_PrintMenu_QuickPrint.Enabled = True
                ' A tab with empty text skips the editor setup and keeps only the defaults above.
                If e.NewTab.Text <> "" Then
                    ' The editor is expected to be the first child of the tab's panel. A tab built
                    ' another way falls through without setting _CurrentEditor.
                    If TypeOf TryCast(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0) Is UserControlEditorBase Then
                        GlobalVars._CurrentEditor = TryCast(TryCast(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase)
                        ButtonItemSaveFile.Enabled = True
                        ButtonItemSaveAs.Enabled = True
                        ButtonItemSaveAll.Enabled = True
                        ButtonItemCut.Enabled = True
                        ButtonItemCopy.Enabled = True
                        ButtonItemFind.Enabled = True
                        ButtonItemReplace.Enabled = True
                        ButtonItemFormat.Enabled = True
                        ButtonItemTabtoSpace.Enabled = True

                        DirectCast(CType(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).Focus()
                        DirectCast(CType(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).EnterControl()
                        ' Format depends on the document language. This overrides the True set a
                        ' few lines earlier, so a language without formatting support leaves
                        ' Format disabled.
                        If (CType(CType(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase)).SyntaxEditorMain.Document.Language.FormattingSupported Then
                            ButtonItemFormat.Enabled = True
                        Else
                            ButtonItemFormat.Enabled = False
                        End If
                        ' The breakpoint and bookmark panels are refreshed so they show the newly
                        ' active document's entries.
                        Me.UserControlBreakpoint1.updateActiveDocumentBreakpoint()
                        Me.UserControlBookmark1.updateActiveDocumentBookmark()
                        ' TypeName returns the runtime class name without a namespace. The literal
                        ' "PSEditorControl" separates PowerShell editors from other editor types.
                        Dim ft As String = TypeName(CType(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0))
                        If ft = "PSEditorControl" Then
                            BarMainApp.CanHide = True
                            'now set up buttons
                            ButtonItemEmailScript.Enabled = True
                            ButtonItemPublishScript.Enabled = True
                            ButtonItemSubmitScript.Enabled = True
                            If Not ct.isEmbedConsole Then
                                Me.PanelDockContainerConsole.Controls.Remove(ct)
                                Me.PanelConsoleM.Controls.Add(ct)
                                ct.isEmbedConsole = True
                            End If
                            ' The editor's Tag holds the document extension, compared in lower
                            ' case. A Tag of ".PS1" therefore enables Save to Library, and ".psm1"
                            ' does not. A Nothing Tag throws into the outer Catch.
                            If CType(e.NewTab, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0).Tag.ToString.ToLower = ".ps1" Then
                                ButtonItemSavetoLibrary.Enabled = True
                            Else
                                ButtonItemSavetoLibrary.Enabled = False
                            End If

                            ButtonItemConsole.Enabled = True
                            ' For PowerShell editors, the mini console is restored only while the
                            ' Console button is checked. Other editor types restore it regardless.
                            If ButtonItemConsole.Checked Then
                                If e.OldTab.Name = "DockContainerItemConsole" Then
                                    If consoleMVisable Or consoleMAutoHide Then
                                        ToggleBar(PanelConsoleM, True)
                                        Dim tempbar As DevComponents.DotNetBar.Bar = TryCast(Me.PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar)
                                        tempbar.AutoHide = consoleMAutoHide

                                    End If
                                End If
                            End If

                        Else
                            ' Editors other than PSEditorControl may be emailed but not published,
                            ' submitted or saved to the library.
                            BarMainApp.CanHide = True
                            ButtonItemEmailScript.Enabled = True
                            ButtonItemPublishScript.Enabled = False
                            ButtonItemSubmitScript.Enabled = False
                            If Not ct.isEmbedConsole Then
                                Me.PanelDockContainerConsole.Controls.Remove(ct)
                                Me.PanelConsoleM.Controls.Add(ct)
                                ct.isEmbedConsole = True
                            End If
                            ButtonItemSavetoLibrary.Enabled = False
                            ButtonItemConsole.Enabled = True
                            If e.OldTab.Name = "DockContainerItemConsole" Then
                                If consoleMVisable Or consoleMAutoHide Then
                                    ToggleBar(PanelConsoleM, True)
                                    Dim tempbar As DevComponents.DotNetBar.Bar = TryCast(Me.PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar)
                                    tempbar.AutoHide = consoleMAutoHide


                                End If
                            End If
                        End If
                    End If

                End If


            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        Finally
            ' Resumes layout even on paths that never suspended it, then forces a recalculation
            ' and repaint so the moved console control is drawn in its new place.
            BarMainApp.ResumeLayout()
            PanelDockContainerConsole.ResumeLayout()
            PanelConsoleM.ResumeLayout()
            BarMainApp.RecalcLayout()
            Me.PanelDockContainerConsole.Refresh()
            PanelConsoleM.Refresh()
            ' Started after every tab change, including cancelled and early-return paths.
            TimerSetFocus.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a tab has closed. It keeps the Start Page button's check mark in step with the
    ''' Getting Started tab, so closing that tab unchecks the button.
    ''' </summary>
    Private Sub BarMainApp_DockTabClosed(sender As Object, e As DevComponents.DotNetBar.DockTabClosingEventArgs) Handles BarMainApp.DockTabClosed

        ButtonItemStartPage.Checked = DockContainerItemGettingStarted.Visible
    End Sub
    ''' <summary>
    ''' Decides whether a tab may close and cleans up. It sets e.Cancel to keep the tab, or
    ''' e.RemoveDockTab and disposes the tab's controls to let it go, then chooses the next selected
    ''' tab.
    ''' </summary>
    Private Sub BarMainApp_DockTabClosing(sender As Object, e As DevComponents.DotNetBar.DockTabClosingEventArgs) Handles BarMainApp.DockTabClosing
        Try
            ' The Console tab hosts the shared console control, so its close is always cancelled.
            If e.DockContainerItem Is DockContainerItemConsole Then
                meMessageBox("The Console tab can't be closed because it is used to run PowerShell commands and scripts.", "Close Tab", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, False)
                e.Cancel = True
                Exit Sub
            End If
            Dim Item As DevComponents.DotNetBar.DockContainerItem = e.DockContainerItem
            ' Getting Started closes with no cleanup. Closing Web selects Console first and then
            ' lets the close proceed.
            If Item Is DockContainerItemGettingStarted Then
                Exit Sub
            ElseIf Item Is DockContainerItemWeb Then
                BarMainApp.SelectedDockContainerItem = DockContainerItemConsole
                Exit Sub
            End If
            ' Document tabs are expected to hold a Panel whose first child is the editor.
            ' Otherwise the DirectCast throws into the outer Catch before any prompt is shown.
            Dim temppanel As Panel = DirectCast(Item.Control, Panel)
            Dim tempDoc As UserControlEditorBase = DirectCast(temppanel.Controls(0), UserControlEditorBase)
            Dim tempstr As String = FolderFactory.GetFolder(FolderFactory.FolderType.Backup)
            Dim tempfile As String = ""
            'clear console if necessary
            If TypeOf temppanel.Controls(0) Is PSEditorControl Then
                DirectCast(temppanel.Controls(0), PSEditorControl).RefreshConsoleBreakpoints(tempDoc.SyntaxEditorMain, tempDoc.SyntaxEditorMain.Document.Filename)
                DirectCast(temppanel.Controls(0), PSEditorControl).SaveDocuemntSetting()
            End If
            LabelPosition.Text = ""
            LabelStatus.Text = ""
            ' A fresh list for each close. It gathers the document's backup files, which are
            ' deleted only after the document has been handled.
            releasedoc = New Collection(Of String)()
            Try

                If TypeOf temppanel.Controls(0) Is PSEditorControl Then
                    Dim doccontrol As PSEditorControl = CType(temppanel.Controls(0), PSEditorControl)
                    ' A document currently being debugged cannot be closed normally. During
                    ' application exit, the host is released and the session ended instead, so
                    ' shutdown can continue.
                    If PlusHost.main.debugState <> PlusHost.main.Enumdebugstate.inactive Then

                        If doccontrol Is PlusHost.main.debugControl Then
                            If GlobalVars._isExiting = False Then
                                meMessageBox("This document is currently executing in the debugger. Please wait until the script finishes or cancel execution first.", "Debugger Active", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, False)
                                e.Cancel = True
                                Return
                            Else
                                ReleaseHost()
                                ExitSession()
                            End If
                        End If
                    End If


                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try
            Try
                ' The first backup candidate is the editor's temp name inside the backup folder.
                ' Paths containing "*" are skipped so a wildcard name never reaches File.Delete,
                ' and only files that exist are listed.
                If tempDoc.TempName <> "" Then
                    tempfile = Path.Combine(tempstr, tempDoc.TempName)
                    If Not tempfile.Contains("*") Then
                        If tempfile <> "" Then
                            If File.Exists(tempfile) Then
                                releasedoc.Add(tempfile)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try
            Try
                If tempDoc.SyntaxEditorMain.Document.Filename <> "" Then
                    ' The second candidate uses only the file name part of the document's path.
                    ' For example, "C:\scripts\a.ps1" maps to "a.ps1" in the backup folder.
                    tempfile = Path.Combine(tempstr, System.IO.Path.GetFileName(tempDoc.SyntaxEditorMain.Document.Filename))

                    If Not tempfile.Contains("*") Then
                        If tempfile <> "" Then
                            If File.Exists(tempfile) Then
                                releasedoc.Add(tempfile)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            If tempDoc.SyntaxEditorMain.Document.Modified Then
                Dim filename As String = ""
                Dim msg As String
                ' The wording changes to "Update" only when the document has a file name and
                ' CheckQuickClick returns True. Otherwise the user is asked to save.
                If tempDoc.SyntaxEditorMain.Document.Filename Is Nothing Then
                    msg = "Document has changed. Save it?"
                ElseIf GlobalData.CheckQuickClick(tempDoc.SyntaxEditorMain) Then
                    msg = "Document has changed. Update it?"
                Else
                    msg = "Document has changed. Save it?"
                End If
                ' The DialogResult is converted to MsgBoxResult. Both enums share numeric values
                ' (Yes 6, No 7, Cancel 2), so the cases below match the dialog's buttons.
                Dim result As Microsoft.VisualBasic.MsgBoxResult = DevComponents.DotNetBar.MessageBoxEx.Show(msg, "Document changed", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Select Case result
                    Case Microsoft.VisualBasic.MsgBoxResult.Yes
                        ' If saving fails and filename is not empty, its text is shown. The close
                        ' is then cancelled and focus returns to the editor, so no data is lost.
                        If SaveCurrentDoc(False, filename) = True Then
                            e.RemoveDockTab = True
                            tempDoc.HideMenu()
                            ' Handlers are cleared before the tab item and panel are disposed.
                            ClearHandlers(tempDoc)
                            Item.Dispose()
                            temppanel.Dispose()
                        Else
                            If filename <> "" Then
                                meMessageBox(filename, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, False)
                            End If
                            e.Cancel = True
                            tempDoc.SyntaxEditorMain.Focus()
                            Exit Sub

                        End If

                    Case Microsoft.VisualBasic.MsgBoxResult.No
                        e.RemoveDockTab = True
                        tempDoc.HideMenu()
                        ClearHandlers(tempDoc)
                        Item.Dispose()
                        temppanel.Dispose()
                    Case Microsoft.VisualBasic.MsgBoxResult.Cancel
                        e.Cancel = True
                        tempDoc.SyntaxEditorMain.Focus()
                        Exit Sub
                    ' A Yes/No/Cancel dialog cannot return these values, so they do nothing.
                    Case Microsoft.VisualBasic.MsgBoxResult.Abort
                    Case Microsoft.VisualBasic.MsgBoxResult.Retry
                    Case Microsoft.VisualBasic.MsgBoxResult.Ignore
                End Select

            Else
                e.RemoveDockTab = True
                tempDoc.HideMenu()
                ClearHandlers(tempDoc)
                Item.Dispose()
                temppanel.Dispose()
            End If
            'clean the temp file
            If releasedoc IsNot Nothing Then
                ' Both cancel paths exit before this point, so backups of a document that stays
                ' open are kept. Deletion is tried twice, and any error is logged without stopping
                ' the loop.
                For Each tempstring As String In releasedoc
                    Try
                        If tempstring <> "" Then
                            If Not tempstring.Contains("*") Then
                                File.Delete(tempstring)
                                If File.Exists(tempstring) Then
                                    File.Delete(tempstring)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                Next
            End If

            ' During a multi-tab close or application exit, no replacement tab is selected.
            If massclose Then
                Exit Sub
            End If
            If GlobalVars._isExiting Then Exit Sub
            ' The new-tab placeholder is the reference point. For items [Console, Doc1, Doc2,
            ' newtab], closing Doc2 selects Doc1, the item two before newtab. Closing Doc1 selects
            ' Doc2, the item just before newtab. If the chosen item is hidden, Console is
            ' selected.
            If BarMainApp.Items.Item(BarMainApp.Items.IndexOf(newtab) - 1) Is e.DockContainerItem Then
                If BarMainApp.Items.Item(BarMainApp.Items.IndexOf(newtab) - 2).Visible Then
                    BarMainApp.SelectedDockContainerItem = BarMainApp.Items.Item(BarMainApp.Items.IndexOf(newtab) - 2)

                Else
                    BarMainApp.SelectedDockContainerItem = DockContainerItemConsole

                End If

            Else
                If BarMainApp.Items.Item(BarMainApp.Items.IndexOf(newtab) - 1).Visible Then

                    BarMainApp.SelectedDockContainerItem = BarMainApp.Items.Item(BarMainApp.Items.IndexOf(newtab) - 1)
                Else
                    BarMainApp.SelectedDockContainerItem = DockContainerItemConsole

                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
