' Main ribbon form code for managing document tabs, the start page, the embedded web browser and
' source-control notifications. The two bulk-close handlers first scan every tab in BarMainApp for
' modified editors and feed them to one SaveAllDialog. They then build a list of tabs to close
' from the user's answer, and close that list while massclose is True. The start page, the
' source-control control and the ribbon buttons raise events that end in shared helpers such as
' CreateDoc, OpenFile, CheckIfFileOpen and ToggleBar. The web handlers share the browser's inout
' flag: after the first completed navigation, outside links go to the system shell instead of the
' embedded browser.
Imports System
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Text
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports System.Resources
Imports TracerX
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Security.Permissions
Imports ActiproSoftware.SyntaxEditor
Imports System.Media

Imports System.Data.Sql
Imports Microsoft.SqlServer
Imports Microsoft.Data.Schema.ScriptDom
Imports MSScriptControl
Imports System.Web.UI.Design
Imports System.Runtime.InteropServices
Imports SysInfo
Imports System.Security.AccessControl
Imports System.Net.Mail
Imports System.Configuration
Imports System.Data.SqlClient
Imports Microsoft.Web.Administration
Imports Personalization
Imports System.DirectoryServices
Imports UpdateCustomer
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Tasks
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.ServiceProcess
Imports Datagram1.Datagram
Imports System.Security
#Region "PSPlusApp"

Partial Friend Class PSPlusApp
   Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'Close all tabs except Console
    Private Sub CloseAllButThisAndTheConsoleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllButThisAndTheConsoleToolStripMenuItem.Click
        ' Closes every document tab except the console, the add-tab item and the tab selected when
        ' the command ran. Modified editors are offered for saving first.
        Try
            Dim mycontainer As DockContainerItem
            ' Captured before any tab closes, so it can be skipped in the close loop and
            ' reselected at the end.
            mycontainer = BarMainApp.SelectedDockContainerItem
            Dim ctc As UserControl
            Dim doccount As Integer = 0, currentfilename As String = "", p As Panel, thisSaveAllDialog As SaveAllDialog = Nothing
            For Each mycont As DockContainerItem In BarMainApp.Items
                ' Every dock item's control is assumed to be a Panel; only its first child is
                ' checked to see whether the tab holds an editor.
                p = DirectCast(mycont.Control, Panel)
                If p.Controls.Count > 0 Then
                    ctc = TryCast(p.Controls(0), UserControlEditorBase)
                Else
                    ctc = Nothing
                End If
                If Not ctc Is Nothing Then 'is editor
                    Dim EditCtc As UserControlEditorBase = DirectCast(ctc, UserControlEditorBase)
                    ' Only unsaved editors the user has not already discarded go into the dialog.
                    If EditCtc.SyntaxEditorMain.Document.Modified And Not EditCtc.Discarded Then
                        ' The form is made visible first, presumably because the modal save dialog
                        ' needs a visible owner, for example when this runs while the window is
                        ' hidden.
                        If Not Me.Visible Then
                            Me.Visible = True
                        End If
                        currentfilename = EditCtc.SyntaxEditorMain.Document.Filename
                        ' An untitled document has no filename, so the tab caption identifies it
                        ' in the dialog instead, e.g. "Untitled3".
                        If currentfilename = "" Then
                            currentfilename = mycont.Text
                        End If
                        ' The dialog is created lazily, so it exists only when at least one
                        ' document is dirty; doccount > 0 below guarantees it is not Nothing when
                        ' shown.
                        If thisSaveAllDialog Is Nothing Then
                            thisSaveAllDialog = New SaveAllDialog
                        End If
                        thisSaveAllDialog.Add(currentfilename, mycont.Image, EditCtc.SyntaxEditorMain.Document.Text)
                        doccount += 1
                    End If
                End If
            Next
            ' Holds the tabs to close. Only this list drives the close loop, so any tab not added
            ' here stays open.
            Dim thisList As New Collection(Of DockContainerItem)
            Dim saveres As DialogResult = Windows.Forms.DialogResult.No
            If doccount > 0 Then
                saveres = thisSaveAllDialog.ShowDialog
                thisSaveAllDialog.Dispose()

                ' Yes hands the still-empty list to SaveAllDocs; Cancel aborts without closing
                ' anything; No marks editors clean and queues them; any other result leaves the
                ' list empty, so nothing is closed.
                Select Case saveres
                    Case Windows.Forms.DialogResult.Yes
                        SaveAllDocs(thisList)
                    Case Windows.Forms.DialogResult.Cancel
                        Return
                    Case Windows.Forms.DialogResult.No 'close without saving or do nothing if windows were closing
                        'close without saving
                        For Each mycont As DockContainerItem In BarMainApp.Items
                            ' In this branch only editor tabs are queued. The start page and web
                            ' tabs are left open, unlike the nothing-to-save branch below, which
                            ' queues every tab except the console and the add tab.
                            If (Not mycont.Name = "DockContainerItemConsole" And Not mycont.Name = "DockContainerItemNewTab" And Not mycont Is mycontainer) Then
                                p = DirectCast(mycont.Control, Panel)
                                If p.Controls.Count > 0 Then
                                    If TypeOf p.Controls(0) Is UserControlEditorBase Then
                                        Dim EditCtc As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
                                        ' Both the document's Modified flag and the editor's
                                        ' _isDirty are cleared, so closing the tab does not raise
                                        ' another save prompt.
                                        EditCtc.SyntaxEditorMain.Document.Modified = False
                                        EditCtc._isDirty = False
                                        thisList.Add(mycont)
                                    End If
                                End If
                            End If
                        Next
                        Exit Select
                    Case Else

                End Select
            Else 'nothing to save
                ' With no dirty editors, every tab except the console and the add tab is queued,
                ' including web and start page tabs; the selected tab is skipped later in the
                ' close loop.
                For Each mycont As DockContainerItem In BarMainApp.Items
                    If (Not mycont.Name = "DockContainerItemConsole" And Not mycont.Name = "DockContainerItemNewTab") Then
                        thisList.Add(mycont)
                    End If
                Next
            End If
            ' massclose is set only around the close loop, letting code that reads it tell a bulk
            ' close apart from a single tab close.
            massclose = True
            For i As Integer = 0 To thisList.Count - 1
                If Not (thisList(i).Name = "DockContainerItemConsole" Or thisList(i).Name = "DockContainerItemNewTab") Then
                    ' Hidden tabs, such as a web tab that was never shown, are skipped rather than
                    ' closed.
                    If thisList(i).Visible Then
                        If Not thisList(i) Is mycontainer Then
                            BarMainApp.CloseDockTab(thisList(i))
                        End If
                    End If
                End If
            Next
            massclose = False
            ' Reselects the tab the user was on, since closing tabs may move the selection.
            BarMainApp.SelectedDockContainerItem = mycontainer
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
    End Sub
    'Close all tabs Except Console and new Window
    Private Sub CloseAllExceptForConsoleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllExceptForConsoleToolStripMenuItem.Click
        ' Same flow as the handler above, except the selected tab is not spared: every tab but the
        ' console and the add tab can be closed, and the console is selected afterwards.
        Try
            Dim ctc As UserControl
            Dim doccount As Integer = 0, currentfilename As String = "", p As Panel, thisSaveAllDialog As SaveAllDialog = Nothing
            For Each mycont As DockContainerItem In BarMainApp.Items
                p = DirectCast(mycont.Control, Panel)
                If p.Controls.Count > 0 Then
                    ctc = TryCast(p.Controls(0), UserControlEditorBase)
                Else
                    ctc = Nothing
                End If
                If Not ctc Is Nothing Then 'is editor
                    Dim EditCtc As UserControlEditorBase = DirectCast(ctc, UserControlEditorBase)
                    If EditCtc.SyntaxEditorMain.Document.Modified And Not EditCtc.Discarded Then
                        If Not Me.Visible Then
                            Me.Visible = True
                        End If
                        currentfilename = EditCtc.SyntaxEditorMain.Document.Filename
                        If currentfilename = "" Then
                            currentfilename = mycont.Text
                        End If
                        If thisSaveAllDialog Is Nothing Then
                            thisSaveAllDialog = New SaveAllDialog
                        End If
                        thisSaveAllDialog.Add(currentfilename, mycont.Image, EditCtc.SyntaxEditorMain.Document.Text)
                        doccount += 1
                    End If
                End If
            Next
            Dim thisList As New Collection(Of DockContainerItem)
            Dim saveres As DialogResult = Windows.Forms.DialogResult.No
            If doccount > 0 Then
                saveres = thisSaveAllDialog.ShowDialog
                thisSaveAllDialog.Dispose()

                Select Case saveres
                    Case Windows.Forms.DialogResult.Yes
                        SaveAllDocs(thisList)
                    Case Windows.Forms.DialogResult.Cancel
                        Return
                    Case Windows.Forms.DialogResult.No 'close without saving or do nothing if windows were closing
                        'close without saving
                        For Each mycont As DockContainerItem In BarMainApp.Items
                            ' Unlike the previous handler, the current tab is not excluded here,
                            ' so it is marked clean and closed like the rest.
                            If (Not mycont.Name = "DockContainerItemConsole" And Not mycont.Name = "DockContainerItemNewTab") Then
                                p = DirectCast(mycont.Control, Panel)
                                If p.Controls.Count > 0 Then
                                    If TypeOf p.Controls(0) Is UserControlEditorBase Then
                                        Dim EditCtc As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
                                        EditCtc.SyntaxEditorMain.Document.Modified = False
                                        EditCtc._isDirty = False
                                        thisList.Add(mycont)
                                    End If
                                End If
                            End If
                        Next
                        Exit Select
                    Case Else

                End Select
            Else 'nothing to save
                For Each mycont As DockContainerItem In BarMainApp.Items
                    If (Not mycont.Name = "DockContainerItemConsole" And Not mycont.Name = "DockContainerItemNewTab") Then
                        thisList.Add(mycont)
                    End If
                Next
            End If

            ' As above, massclose brackets the close loop so code reading it during CloseDockTab
            ' sees a bulk close in progress.
            massclose = True
            For i As Integer = 0 To thisList.Count - 1
                If Not (thisList(i).Name = "DockContainerItemConsole" Or thisList(i).Name = "DockContainerItemNewTab") Then
                    If thisList(i).Visible Then
                        BarMainApp.CloseDockTab(thisList(i))
                    End If
                End If
            Next
            massclose = False
            ' The console always survives the loop, so it is a safe tab to select.
            BarMainApp.SelectedDockContainerItem = DockContainerItemConsole
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        Try
            ' The counter is incremented before use, so each new document's caption number is one
            ' higher than the last, e.g. the third new document is named Untitled followed by 3 if
            ' the counter started at 0.
            newdocCount += 1
            CreateDoc(".ps1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
    End Sub

#Region "Editor Events"


    ''' <summary>
    ''' Builds the start page control, docks it into the getting-started panel and subscribes to its
    ''' three events. Called at run time rather than by the designer.
    ''' </summary>
    Public Sub CreateStartPage()
        Try
            ' Resources are read through the find/replace form's resource manager and applied
            ' under the "UserControlStartPage1" key to size and lay out the start page.
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(PSP.Components.Editor.EditorBaseControl.FindReplaceForm2))
            UserControlStartPage1 = New UserControlStartPage
            UserControlStartPage1.BackColor = System.Drawing.Color.Transparent
            resources.ApplyResources(UserControlStartPage1, "UserControlStartPage1")
            UserControlStartPage1.Name = "UserControlStartPage1"
            UserControlStartPage1.Dock = DockStyle.Fill
            AddHandler UserControlStartPage1.TaskEvent, New PSP.UserControlStartPage.TaskEventEventHandler(AddressOf Me.UserControlStartPage1_TaskEvent)
            AddHandler UserControlStartPage1.navgateClick, New PSP.UserControlStartPage.navgateClickEventHandler(AddressOf Me.UserControlStartPage1_navgateClick)
            AddHandler UserControlStartPage1.RecentEvent, New PSP.UserControlStartPage.RecentEventEventHandler(AddressOf Me.UserControlStartPage1_RecentEvent)
            PanelDockContainerGettingStarted.Controls.Add(UserControlStartPage1)
            ' Starts the focus timer, which later moves focus to the console once the resetfocus
            ' flag is set and a suitable tab is selected.
            TimerResetfocus.Enabled = True
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Maps start page task names to new documents: "NewPS1" creates a .ps1 script and "NewPSM"
    ''' creates a .psm1 module. Any other task name is ignored.
    ''' </summary>
    Private Sub UserControlStartPage1_TaskEvent(ByVal task As String)
        Select Case task
            Case "NewPS1"
                Try
                    newdocCount += 1
                    CreateDoc(".ps1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                End Try
            Case "NewPSM"
                Try
                    newdocCount += 1
                    CreateDoc(".psm1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                End Try
        End Select


    End Sub
    ''' <summary>
    ''' A recent-file entry is either a plain file path or an embedded-script reference built from
    ''' parts joined by the "\.EMS.\" separator.
    ''' </summary>
    Private Sub UserControlStartPage1_RecentEvent(ByVal docpath As String)
        If docpath.Contains("EmbedScript\.EMS.\") Then
            ' For example, "Lib\EmbedScript\.EMS.\7\.EMS.\A\.EMS.\B" splits into
            ' {"Lib\EmbedScript", "7", "A", "B"}, so openEmbedScript receives 7, "A" and "B". A
            ' non-numeric second part makes Integer.Parse throw, and nothing here catches it.
            Dim du() As String = docpath.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)
            QuickClickLibrary.openEmbedScript(Integer.Parse(du(1)), du(2), du(3))
        Else
            OpenFile(docpath)
        End If

    End Sub
    ''' <summary>
    ''' Shows and selects the web tab before navigating, so the page is visible even if the tab was
    ''' hidden.
    ''' </summary>
    Private Sub UserControlStartPage1_navgateClick(ByVal sender As System.Object, ByVal url As String)

        DockContainerItemWeb.Visible = True
        BarMainApp.SelectedDockContainerItem = DockContainerItemWeb
        ' The "{Help}" prefix is 6 characters long, so "{Help}topic.htm" opens the topic
        ' "topic.htm" inside the help file at PSPhelpfilePath; any other string is treated as a
        ' URL.
        If url.StartsWith("{Help}") Then
            WebHelp1.Navigate(PSPhelpfilePath, url.Substring(6))
        Else
            WebHelp1.Navigate(url)
        End If
    End Sub


    ''' <summary>
    ''' Removes one URL from the cache through DeleteUrlCacheEntry.
    ''' </summary>
    Public Sub DeleteFromUrlCache(ByVal url As String)

        Dim Result As Long
        Dim RetVal As Integer

        Result = DeleteUrlCacheEntry(url)


        ' A zero result counts as failure. Only access denied is turned into an exception; any
        ' other error code is silently ignored.
        If Result = 0 Then
            RetVal = Marshal.GetLastWin32Error()

            If RetVal = ERROR_ACCESS_DENIED Then
                Throw New ApplicationException("Access denied: " & url)
            End If
        End If

    End Sub

#End Region

#Region "web"

    ''' <summary>
    ''' On a navigation failure, the browser falls back to a local static page inside the
    ''' application folder, picked by the role stored in GlobalVars._chooseRoles.
    ''' </summary>
    Private Sub WebBrowserMelretro_NavigateError(ByVal sender As Object, ByVal e As WebControl.WebBrowserNavigateErrorEventArgs)
        Dim w As WebControl.WebBrowser2 = TryCast(sender, WebControl.WebBrowser2)
        If Not w Is Nothing Then
            Dim FL As String = FolderFactory.GetFolder(FolderFactory.FolderType.InternalApp)
            ' "SQL" and "SharePoint" each get their own page; every other role, including an unset
            ' one, gets the free-tools page.
            If GlobalVars._chooseRoles = "SQL" Then
                ' These paths contain "StaticHTML", so the Navigating handler below lets them load
                ' inside the browser even after inout has been set.
                Dim url As String = FL & "\StaticHTML\SQLadmintoolset-TabPage_static.html"
                Dim myEventArgs As New Uri(url, UriKind.RelativeOrAbsolute)
                w.Navigate(myEventArgs)
            ElseIf GlobalVars._chooseRoles = "SharePoint" Then
                Dim url As String = FL & "\StaticHTML\SPadmintoolset-TabPage_static.html"
                Dim myEventArgs As New Uri(url, UriKind.RelativeOrAbsolute)
                w.Navigate(myEventArgs)
            Else
                Dim url As String = FL & "\StaticHTML\FreeTools-TabPage_static.html"
                Dim myEventArgs As New Uri(url, UriKind.RelativeOrAbsolute)
                w.Navigate(myEventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the embedded browser on its first page. Once a navigation has completed and set inout,
    ''' every later non-static navigation is cancelled.
    ''' </summary>
    Private Sub WebBrowserMelretro_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        ' The URL is lowercased first, so "StaticHTML" in any letter case counts as a local static
        ' page and is never intercepted.
        Dim staticfile As Boolean = e.Url.ToString.ToLower.Contains("statichtml")
        If Not staticfile Then
            Dim w As WebControl.WebBrowser2 = TryCast(sender, WebControl.WebBrowser2)
            If Not w Is Nothing Then
                ' While inout is not True, navigation proceeds inside the control, so the initial
                ' page can load.
                If w.inout = True Then
                    Dim scheme As String = e.Url.Scheme
                    ' Only http, https and mailto links are passed to the shell's default handler;
                    ' other schemes, such as file or javascript, are cancelled without being
                    ' opened anywhere.
                    If scheme = Uri.UriSchemeHttp OrElse scheme = Uri.UriSchemeHttps OrElse scheme = Uri.UriSchemeMailto Then
                        System.Diagnostics.Process.Start(e.Url.ToString)
                    End If
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting inout after each completed navigation is what arms the interception in the
    ''' Navigating handler for all later links.
    ''' </summary>
    Private Sub WebBrowserMelretro_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        Dim w As WebControl.WebBrowser2 = TryCast(sender, WebControl.WebBrowser2)
        If w IsNot Nothing Then
            w.inout = True
        End If
    End Sub

#End Region

#Region "TabControls"


    Private Sub ButtonItemTabLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemTabLeft.Click
        Me.CycleLeft()
    End Sub

    Private Sub ButtonItemTabRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemTabRight.Click
        Me.CycleRight()
    End Sub

    Private Sub ButtonItemTabClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemTabClose.Click
        Me.CloseTab()
    End Sub

    ''' <summary>
    ''' The console tab can never be closed from this button; any other selected tab is closed.
    ''' </summary>
    Private Sub CloseTab()
        If Not BarMainApp.Items.Item(BarMainApp.SelectedDockTab) Is DockContainerItemConsole Then
            Dim ic As DockContainerItem = BarMainApp.SelectedDockContainerItem
            BarMainApp.CloseDockTab(ic)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection one tab right and wraps to tab 0 when it would land on the add-tab item.
    ''' A hidden web tab is jumped over.
    ''' </summary>
    Private Sub CycleRight()
        ' Example with items Console(0), Doc(1), Web(2), Doc(3) and add tab(4): from 3 the next
        ' item is the add tab, so the selection wraps to 0.
        If BarMainApp.Items.Item(BarMainApp.SelectedDockTab + 1) Is newtab Then  'at add tab
            BarMainApp.SelectedDockTab = 0

        Else

            If BarMainApp.SelectedDockTab < BarMainApp.Items.Count - 1 Then 'cycle right one
                ' From 1 in that example with the web tab hidden, the selection jumps two places
                ' to 3; if the item after the hidden web tab is the add tab, the selection stays
                ' where it is.
                If BarMainApp.Items.Item(BarMainApp.SelectedDockTab + 1) Is DockContainerItemWeb Then 'webtab cannot be crossed
                    If DockContainerItemWeb.Visible Then
                        BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab + 1
                    Else
                        If BarMainApp.Items.Item(BarMainApp.SelectedDockTab + 2) Is newtab Then 'at add tab
                        Else
                            BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab + 2
                        End If
                    End If
                Else
                    BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab + 1
                End If
            Else
                ' At the last index there is no next tab, so the selection wraps to the first tab.
                BarMainApp.SelectedDockTab = 0

            End If

        End If
    End Sub

    ''' <summary>
    ''' Moves the selection one tab left and does not wrap: at tab 0 it stays at 0. A hidden web tab
    ''' is jumped over, e.g. from 3 with a hidden web tab at 2 the selection goes to 1.
    ''' </summary>
    Private Sub CycleLeft()


        If BarMainApp.SelectedDockTab > 0 Then
            If BarMainApp.Items.Item(BarMainApp.SelectedDockTab - 1) Is DockContainerItemWeb Then 'webtab cannot be crossed
                If DockContainerItemWeb.Visible Then
                    BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab - 1
                Else
                    BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab - 2
                End If
            Else
                BarMainApp.SelectedDockTab = BarMainApp.SelectedDockTab - 1

            End If
        Else
            BarMainApp.SelectedDockTab = 0
        End If
    End Sub

#End Region

    Private Sub WriteControlError(ByVal errortext As String)
        CLog.WriteLog(errortext)
    End Sub

#Region "File-SCC"


    ''' <summary>
    ''' Copies the active document's path to the clipboard. For the console, start page and web tabs
    ''' the clipboard is only cleared.
    ''' </summary>
    Private Sub FullFilenameToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullFilenameToClipboardToolStripMenuItem.Click
        Try
            If (BarMainApp.Items.Item(BarMainApp.SelectedDockTab).Name = "DockContainerItemConsole" Or BarMainApp.Items.Item(BarMainApp.SelectedDockTab).Name = "DockContainerItemGettingStarted" Or BarMainApp.Items.Item(BarMainApp.SelectedDockTab) Is DockContainerItemWeb) Then
                Clipboard.Clear()
            Else
                Clipboard.Clear()
                ' When Filename is Nothing, the clipboard is left empty. An empty filename means
                ' an untitled document, so the tab caption is copied instead.
                If _activeEdit.Document.Filename IsNot Nothing Then
                    If _activeEdit.Document.Filename = "" Then
                        Clipboard.SetText(_activeBar.SelectedDockContainerItem.Text)
                    Else
                        Clipboard.SetText(_activeEdit.Document.Filename)
                    End If
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Every source-control message is logged. Messages of the form "text#C#code#C#detail" also
    ''' carry a result code.
    ''' </summary>
    Private Sub UserControlFileSCC1_eLogEvent(ByVal stext As String) Handles UserControlFileSCC1.eLogEvent
        CLog.WriteLog(stext)
        If stext.Contains("#C#") Then
            Dim du() As String = stext.Split(New String() {"#C#"}, StringSplitOptions.None)
            ' Codes 0, 2 and 5 are not shown. Any other code pops up the third part, e.g.
            ' "op#C#3#C#Locked by another user" shows "Locked by another user". Fewer than three
            ' parts or a non-numeric code would throw here.
            If Integer.Parse(du(1)) <> 0 And Integer.Parse(du(1)) <> 2 And Integer.Parse(du(1)) <> 5 Then
                MsgBox(du(2), MsgBoxStyle.Information, "Error")
            End If
        End If
    End Sub

    Private Sub UserControlFileSCC1_eOpenFile(ByVal stext As String) Handles UserControlFileSCC1.eOpenFile
        OpenFile(stext)
    End Sub
    ''' <summary>
    ''' Refreshes the tab of an open file after checkout, check-in or undo. CheckIfFileOpen returns
    ''' -1 when the file is not open, and nothing happens then.
    ''' </summary>
    Private Sub updateicon(ByVal path As String) 'on checkout checkin  undo
        Dim i As Integer = CheckIfFileOpen(path)
        If i > -1 Then
            Dim c As DockContainerItem = DirectCast(BarMainApp.Items(i), DockContainerItem)
            Dim p As Panel = DirectCast(c.Control, Panel)
            ' Assumes the first control in the tab's panel is an editor, which holds for any tab
            ' CheckIfFileOpen matches by path.
            Dim h As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
            ' The editor's _readonly flag mirrors the file's ReadOnly attribute on disk, and
            ' GetIcon then reflects the new state in the tab image.
            If (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                h._readonly = True
            Else
                h._readonly = False
            End If
            c.Image = h.GetIcon
        End If
    End Sub
    ''' <summary>
    ''' Reacts to status codes from the source-control control. The three PASS codes update an open
    ''' file's tab, and SCS/SCSS bracket a source-control operation.
    ''' </summary>
    Private Sub UserControlFileSCC1_eSCCstatus(ByVal status As String, ByVal path As String) Handles UserControlFileSCC1.eSCCstatus
        Select Case status
            Case "CKINPASS"
                'update UI to checked in

                Dim i As Integer = CheckIfFileOpen(path)
                If i > -1 Then
                    Dim c As DockContainerItem = DirectCast(BarMainApp.Items(i), DockContainerItem)
                    Dim p As Panel = DirectCast(c.Control, Panel)
                    Dim h As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
                    If (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        h._readonly = True
                    Else
                        h._readonly = False
                    End If
                    c.Image = h.GetIcon
                End If
            Case "UCOPASS"
                Dim i As Integer = CheckIfFileOpen(path)
                If i > -1 Then
                    Dim c As DockContainerItem = DirectCast(BarMainApp.Items(i), DockContainerItem)
                    Dim p As Panel = DirectCast(c.Control, Panel)
                    Dim h As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
                    ' After an undo-checkout the file on disk holds the repository version, so the
                    ' editor reloads it with detected encoding; any unsaved text in that editor is
                    ' replaced.
                    h.SyntaxEditorMain.Document.LoadFile(path, GlobalData.DetectEncoding(path))
                    If (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        h._readonly = True
                    Else
                        h._readonly = False
                    End If
                    c.Image = h.GetIcon
                End If
            Case "CKOPASS"
                Dim i As Integer = CheckIfFileOpen(path)
                If i > -1 Then
                    Dim c As DockContainerItem = DirectCast(BarMainApp.Items(i), DockContainerItem)
                    Dim p As Panel = DirectCast(c.Control, Panel)
                    Dim h As UserControlEditorBase = DirectCast(p.Controls(0), UserControlEditorBase)
                    If (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        h._readonly = True
                    Else
                        h._readonly = False
                    End If
                    c.Image = h.GetIcon
                End If
            Case "SETTING"
                ' Opens the settings dialog at page index 8.
                ShowPSSettings(8)
            Case "SCS"
                ' The whole form is disabled while the operation runs. SCSS re-enables it, so the
                ' two codes must arrive as a pair or the form stays disabled.
                Me.Enabled = False
            Case "SCSS"
                Me.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Called by an editor to check out its own file. On success, the read-only flag and tab icon
    ''' are refreshed on that same editor.
    ''' </summary>
    Friend Sub eCheckoutFile(ByVal sender As UserControlEditorBase, ByVal path As String)
        ' The path is lowercased for CheckOutFile, but CheckIfFileOpen gets the original casing.
        If UserControlFileSCC1.CheckOutFile(path.ToLower) Then
            Dim i As Integer = CheckIfFileOpen(path)
            If i > -1 Then
                Dim c As DockContainerItem = DirectCast(BarMainApp.Items(i), DockContainerItem)
                If (File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    sender._readonly = True
                Else
                    sender._readonly = False
                End If
                c.Image = sender.GetIcon
            End If
        End If
    End Sub


#End Region

    Private Sub RibbonTabItemHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonTabItemHome.Click
    End Sub

    Private Sub ButtonItemPublishToModule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPublishToModule.Click
        LoadPublishToModuleWizard()

    End Sub

    ''' <summary>
    ''' Uses each screen's working area, which excludes the taskbar, so a point lying on the taskbar
    ''' returns False. Callers can use this to check that a saved window position is still visible.
    ''' </summary>
    Public Function IsOnScreen(ByVal topleft As Point) As Boolean
        For Each scrn As Screen In Screen.AllScreens

            If scrn.WorkingArea.Contains(topleft) Then
                Return True
            End If
        Next

        Return False
    End Function


    ''' <summary>
    ''' Runs on each tick while enabled but acts only once per resetfocus request: the flag is
    ''' cleared before focus moves.
    ''' </summary>
    Private Sub TimerResetfocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerResetfocus.Tick
        ' Acts only when the selected tab is an editor, the console, the web tab or the start
        ' page. The first child of the selected item's control is read for the editor check.
        If (resetfocus) AndAlso (((TypeOf (BarMainApp.SelectedDockContainerItem.Control.Controls(0)) Is UserControlEditorBase)) Or BarMainApp.SelectedDockContainerItem Is DockContainerItemConsole Or BarMainApp.SelectedDockContainerItem Is DockContainerItemWeb Or BarMainApp.SelectedDockContainerItem Is DockContainerItemGettingStarted) Then
            resetfocus = False
            If (Not ct Is Nothing) Then
                ' The console panel is focused before its inner control p1, so focus lands inside
                ' the console. Both steps are skipped until ct exists.
                PanelConsoleM.Focus()
                ct.p1.Focus()
            End If
        End If
    End Sub
    Private Sub ButtonItemLibraryView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemLibraryView.Click
        ' After toggling, visibility is read from the library control's grandparent Bar. Only when
        ' that bar is shown does a 50 ms timer move focus to the inline editor, giving the bar
        ' time to appear.
        ToggleBar(QuickClickLibrary, ButtonItemLibraryView.Checked)
        If (CType(QuickClickLibrary.Parent.Parent, DevComponents.DotNetBar.Bar).Visible) Then
            TimerFocusInlineEditor.Interval = 50
            TimerFocusInlineEditor.Enabled = True
        End If

    End Sub


    Private Sub ButtonItemSnippetsView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSnippetsView.Click
        ' Shows or hides the snippets bar to match the button's checked state.
        ToggleBar(UserControlSnippets, ButtonItemSnippetsView.Checked)
    End Sub

    Private Sub ButtonItemSourceControlView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSourceControlView.Click
        ' Shows or hides the source-control bar to match the button's checked state.
        ToggleBar(UserControlFileSCC1, ButtonItemSourceControlView.Checked)
    End Sub

End Class
#End Region
