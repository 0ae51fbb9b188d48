' Edits an HTML document in a syntax editor that uses the XML language with schema validation,
' next to a second editor holding the XSD that drives that validation. Schema buttons load an XSD
' into the second editor, then hand its text to one shared schema resolver attached to the main
' document. Each UserInterfaceUpdate of the main editor rebuilds the outline tree and the error
' list from the semantic parse data, and choosing the second tab writes the editor text into an
' embedded browser as a preview. ShowMenu and HideMenu merge and unmerge the ribbon bars, using
' _merged so each runs only once per merge state.
Imports ActiproSoftware.SyntaxEditor
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Reflection
Imports PSP.Components

Partial Friend Class EditHTM

    ''' <summary>
    ''' Private enum of seven actions, numbered 0 to 6 in declaration order.
    ''' </summary>
    Private Enum AppAction As Integer
        OpenXml
        OpenSchema
        XsdSchema
        XsltSchema
        DynamicLanguageSchema
        ClearSchema
        [Help]
    End Enum

    ''' <summary>
    ''' Receives the name of the ribbon tab that was selected when HideMenu last unmerged the bars.
    ''' </summary>
    Private _selectedTab As String
    ''' <summary>
    ''' Tabs of the last TabStrip added to the dock bar, captured in Bar1_ControlAdded.
    ''' </summary>
    Private _tabcollection As TabsCollection
    ''' <summary>
    ''' One resolver for the whole form: each schema load passes the XSD editor's text to it, and
    ''' the clear-schema button empties it.
    ''' </summary>
    Private _schemaResolver As Addons.Xml.XmlSchemaResolver
    ''' <summary>
    ''' parent must be a PSPlusApp or Nothing; any other object makes the CType throw.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        MyBase.New()
        _parent = CType(parent, PSPlusApp)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SuspendLayout()
        TabControlPanel1.SuspendLayout()

        ' Reparents the designer-placed main editor into the first tab panel so it fills that tab.
        Me.Controls.Remove(SyntaxEditorMain)
        TabControlPanel1.Controls.Add(SyntaxEditorMain)
        SyntaxEditorMain.Dock = DockStyle.Fill
        SyntaxEditorMain.BringToFront()
        UserControlErrorList1.ErrorOn = True

        ' The outline and error-list updates read SemanticParseData, which this service fills in
        ' the background.
        ActiproSoftware.SyntaxEditor.SemanticParserService.Start()
        ' A single language instance, with schema validation and automatic outlining, is shared by
        ' both editors.
        Dim registeredLanguage = New Addons.Xml.XmlSyntaxLanguage()
        registeredLanguage.SchemaValidationEnabled = True
        Me.SyntaxEditorMain.Document.Language = registeredLanguage
        Me.SyntaxEditorMain.Document.Outlining.Mode = OutliningMode.Automatic
        xsdEditor.Document.Language = registeredLanguage
        xsdEditor.Document.Outlining.Mode = OutliningMode.Automatic


        'Set the LanguageData property to the resolver so other documents of the same language
        ' can
        'use the same resolver and avoid unnecessary loads
        _schemaResolver = New Addons.Xml.XmlSchemaResolver
        ' Only the main document gets the resolver, so validation errors come from the HTML text,
        ' not from the XSD editor.
        Me.SyntaxEditorMain.Document.LanguageData = _schemaResolver

        'Set TreeView image lists
        xmlDocumentOutlineTreeView.ImageList = SyntaxEditor.ReflectionImageList
        ' Both outline trees use the same image list.
        xsdDocumentOutlineTreeView.ImageList = SyntaxEditor.ReflectionImageList

        ' Layout resumes in the reverse order of the suspends above.
        TabControlPanel1.ResumeLayout()
        Me.ResumeLayout()
    End Sub
    Friend Overrides Function GetIcon() As System.Drawing.Image
        ' Read-only documents show the locked icon.
        If _readonly Then
            Return My.Resources.document_html_new_locked
        Else
            Return My.Resources.document_html_new
        End If
    End Function

    ''' <summary>
    ''' Opening is delegated to the host application.
    ''' </summary>
    Public Sub OpenFile(ByVal path As String)
        _parent.OpenFile(path)
    End Sub
    ''' <summary>
    ''' Focuses the editor and merges the ribbon bars only if not already merged. The Start tab is
    ''' selected when no tab was remembered, or when the remembered name ends with ".start" in any
    ''' letter case; otherwise the ribbon keeps its current selection.
    ''' </summary>
    Public Overrides Sub ShowMenu()
        Me.ActiveControl = SyntaxEditorMain
        If Not _parent Is Nothing Then
            If Not _merged Then
                _merged = True

                Dim ribbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl
                Start.MergeRibbonBars(ribbon)
                If GlobalVars.selectedTab Is Nothing Then
                    ribbon.SelectedRibbonTabItem = Start.RibbonTabItem
                Else

                    If GlobalVars.selectedTab.ToLower.EndsWith(".start") Then
                        ribbon.SelectedRibbonTabItem = Start.RibbonTabItem
                    End If
                End If

                ribbon.RecalcLayout()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The selected tab name is recorded before RemoveMergedRibbonBars, so the next ShowMenu can
    ''' tell whether a Start tab was active. If removal leaves nothing selected, the first visible
    ''' tab is chosen.
    ''' </summary>
    Public Overrides Sub HideMenu()
        If Not _parent Is Nothing AndAlso _merged Then
            _merged = False
            Dim ribbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl

            If ribbon.SelectedRibbonTabItem Is Nothing Then
                ribbon.SelectFirstVisibleRibbonTab()
            Else
                GlobalVars.selectedTab = ribbon.SelectedRibbonTabItem.Name
            End If

            _selectedTab = ribbon.SelectedRibbonTabItem.Name
            Start.RemoveMergedRibbonBars(ribbon)

            If ribbon.SelectedRibbonTabItem Is Nothing Then
                ribbon.SelectFirstVisibleRibbonTab()
            End If
        End If
    End Sub

#Region " Intialization"

    ''' <summary>
    ''' Every UI update of the main editor refreshes both the outline and the error list.
    ''' </summary>
    Private Sub SyntaxEditorMain_UserInterfaceUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles SyntaxEditorMain.UserInterfaceUpdate
        UpdateXmlDocumentOutline()

        UpdateErrorsList()
    End Sub
    Private Sub xsdEditor_UserInterfaceUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles xsdEditor.UserInterfaceUpdate
        UpdateXsdDocumentOutline()
    End Sub
    ''' <summary>
    ''' Documents whose parse data ends past offset 35000 get a one-line placeholder instead of a
    ''' tree, e.g. one ending at 40000. Any exception is logged and swallowed.
    ''' </summary>
    Public Sub UpdateXmlDocumentOutline()
        Try
            'Update document outline if the parse data is available
            If TypeOf SyntaxEditorMain.Document.SemanticParseData Is ICompilationUnit Then
                Dim compilationUnit As ICompilationUnit = CType(SyntaxEditorMain.Document.SemanticParseData, ICompilationUnit)
                If compilationUnit.EndOffset > 35000 Then
                    xmlDocumentOutlineTreeView.Nodes.Clear()
                    xmlDocumentOutlineTreeView.Nodes.Add("(Not showing outline since XML document is very large)")
                Else
                    ' The updater is keyed by the document's Guid and fills the given tree view.
                    Dim docUpdater As New SimpleLanguage.Ast.DocumentOutlineUpdater(SyntaxEditorMain.Document.Guid, xmlDocumentOutlineTreeView)
                    docUpdater.Process(compilationUnit)
                End If
            Else
                xmlDocumentOutlineTreeView.Nodes.Clear()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Same as the XML outline but with no size limit and no Try, so exceptions reach the caller.
    ''' </summary>
    Public Sub UpdateXsdDocumentOutline()
        'Update document outline if the parse data is available
        If TypeOf xsdEditor.Document.SemanticParseData Is ICompilationUnit Then
            Dim compilationUnit As ICompilationUnit = CType(xsdEditor.Document.SemanticParseData, ICompilationUnit)
            Dim docUpdater As New SimpleLanguage.Ast.DocumentOutlineUpdater(xsdEditor.Document.Guid, xsdDocumentOutlineTreeView)
            docUpdater.Process(compilationUnit)
        Else
            xsdDocumentOutlineTreeView.Nodes.Clear()
        End If
    End Sub

    Public Overrides Sub RecalcLayout()
        TabControl.RecalcLayout()
    End Sub

#End Region

    ''' <summary>
    ''' Uses XMLSchema.xsd from the host's XML folder. If the main editor is empty and the file
    ''' exists, offers to load it there; then loads it into the XSD editor and resolver and marks
    ''' only ButtonItem2 checked. A missing file shows an installation error and changes nothing.
    ''' </summary>
    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem2.Click

        Dim file As String
        file = System.IO.Path.Combine(PlusHost.main._xmlpath, "XMLSchema.xsd")

        If System.IO.File.Exists(file) Then
            If SyntaxEditorMain.Document.Length = 0 Then
                If DevComponents.DotNetBar.MessageBoxEx.Show("Would you like to load a sample XML file for this schema?", "HTML File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SyntaxEditorMain.Document.LoadFile(file, GlobalData.DetectEncoding(file))
                End If
            End If
        End If

        file = System.IO.Path.Combine(PlusHost.main._xmlpath, "XMLSchema.xsd")
        If System.IO.File.Exists(file) Then
            ' Unlike the other schema loads, no encoding detection is passed here.
            xsdEditor.Document.LoadFile(file)
            Try
                ' The resolver reads the editor's text at this moment; later edits in the XSD
                ' editor are not re-sent. A load failure only shows a message, and the check marks
                ' below are still set.
                _schemaResolver.LoadSchema(xsdEditor.Document.Text)
            Catch ex As System.Exception
                Dim text As String = ("An exception occurred while attempting to load the schema:" & Constants.vbCrLf) & ex.Message
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, text, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ButtonItem2.Checked = True
            ButtonItem7.Checked = False
            ButtonItem4.Checked = False
            ToggleXSD(True)
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("Installation Error - File not found: """ & file & """", "File missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Offers the XHTML sample file for an empty document, then loads the XHTML schema.
    ''' </summary>
    Private Sub ButtonItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem7.Click
        Dim file As String
        file = System.IO.Path.Combine(PlusHost.main._xmlpath, "XHTML.html")

        If System.IO.File.Exists(file) Then
            If SyntaxEditorMain.Document.Length = 0 Then
                If DevComponents.DotNetBar.MessageBoxEx.Show("Would you like to load a sample XML file for this schema?", "HTML File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SyntaxEditorMain.Document.LoadFile(file, GlobalData.DetectEncoding(file))
                End If
            End If
        End If

        OpenHTMLSchema()
    End Sub
    ''' <summary>
    ''' Also called from Load, so the XHTML schema is active from the start.
    ''' </summary>
    Private Sub OpenHTMLSchema()
        Dim file As String = System.IO.Path.Combine(PlusHost.main._xmlpath, "XHTML.xsd")
        If System.IO.File.Exists(file) Then
            xsdEditor.Document.LoadFile(file, GlobalData.DetectEncoding(file))
            Try
                _schemaResolver.LoadSchema(xsdEditor.Document.Text)
            Catch ex As System.Exception
                Dim text As String = ("An exception occurred while attempting to load the schema:" & Constants.vbCrLf) & ex.Message
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, text, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ButtonItem2.Checked = False
            ButtonItem7.Checked = True
            ButtonItem4.Checked = False
            ToggleXSD(True)
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("Installation Error - File not found: """ & file & """", "File missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Cancel leaves the current schema and check marks unchanged. After a load, all three built-in
    ''' schema buttons are unchecked, since the schema is a custom one.
    ''' </summary>
    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem1.Click
        OpenFileDialog.Title = "Open Custom Schema"
        OpenFileDialog.Filter = "XSD document (*.xsd)|*.xsd"
        OpenFileDialog.FileName = ""


        If OpenFileDialog.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If


        'Load the input schema into the xsdEditor and use it for validation
        xsdEditor.Document.LoadFile(OpenFileDialog.FileName, GlobalData.DetectEncoding(OpenFileDialog.FileName))
        Try
            _schemaResolver.LoadSchema(xsdEditor.Document.Text)
        Catch ex As System.Exception
            Dim text As String = ("An exception occurred while attempting to load the schema:" & Constants.vbCrLf) & ex.Message
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, text, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ToggleXSD(True)
        ButtonItem2.Checked = False
        ButtonItem7.Checked = False
        ButtonItem4.Checked = False
    End Sub

    ''' <summary>
    ''' Returns to the first tab, empties the XSD editor and the resolver, and shows "(none)" as the
    ''' schema file name.
    ''' </summary>
    Private Sub ButtonItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem4.Click
        ToggleXSD(False)
        xsdEditor.Document.Text = Nothing
        _schemaResolver.ClearSchemas()
        xsdEditor.Document.Filename = "(none)"
        ButtonItem2.Checked = False
        ButtonItem7.Checked = False
        ButtonItem4.Checked = True
    End Sub
    ''' <summary>
    ''' Only False resets the selection to the first tab and first dock item; either value keeps the
    ''' tab strip and the second dock item visible.
    ''' </summary>
    Private Sub ToggleXSD(ByVal mode As Boolean)

        If Not mode Then
            TabControl.SelectedTab = TabItem1
            BarStatus.SelectedDockContainerItem = DockContainerItem1
        End If
        TabControl.TabStrip.Visible = True
        DockContainerItem2.Visible = True
        BarStatus.RecalcLayout()
    End Sub

    ''' <summary>
    ''' Indicators are cleared first so a double-click highlight from an earlier error list does not
    ''' linger.
    ''' </summary>
    Public Sub UpdateErrorsList()
        Dim syntaxErrors As System.Collections.IList = Nothing

        ClearIndicatorsInvoke()

        'Get the syntax errors, if the semantic parse data implements the ICompilationUnit interface
        If TypeOf (SyntaxEditorMain.Document.SemanticParseData) Is ICompilationUnit Then syntaxErrors = CType(SyntaxEditorMain.Document.SemanticParseData, ICompilationUnit).SyntaxErrors

        'If there were errors, display them in the ListView
        If Not (syntaxErrors Is Nothing) Then

            UserControlErrorList1.errorsListViewEX.BeginUpdate()
            UserControlErrorList1.errorsListViewEX.Items.Clear()

            Dim i As Integer
            ' At most 100 errors are listed (indexes 0 to 99); the loop stops early when there are
            ' fewer.
            For i = 0 To 99
                If i >= syntaxErrors.Count Then
                    Exit For
                End If
                Dim syntaxError As SyntaxError = CType(syntaxErrors(i), SyntaxError)
                Dim line As DocumentPosition = _
                SyntaxEditorMain.Document.OffsetToPosition(syntaxError.TextRange.StartOffset)
                Dim listItem As New ListViewItem(New String() {(line.Line + 1).ToString(), (line.Character + 1).ToString(), syntaxError.Message})
                listItem.Tag = syntaxError.TextRange
                UserControlErrorList1.errorsListViewEX.Items.Add(listItem)
            Next i

            UserControlErrorList1.errorsListViewEX.EndUpdate()

            ' An empty list sizes the message column to its header; otherwise it is sized to the
            ' longest message.
            If UserControlErrorList1.errorsListViewEX.Items.Count = 0 Then
                UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
            Else
                UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)
            End If
        Else
            ' Without parse data the list is emptied without resizing columns.
            UserControlErrorList1.errorsListViewEX.Items.Clear()
        End If
    End Sub

    Private Sub UserControlErrorList1_ErrorDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles UserControlErrorList1.ErrorDoubleClick
        Dim item As ListViewItem = UserControlErrorList1.errorsListViewEX.HitTest(e.Location).Item
        If Not item Is Nothing Then
            ' The row's first column is the one-based line number; it is reduced by one before
            ' indexing Lines. Example: row "5" highlights Lines(4).
            Dim line As Object = Integer.Parse(item.Text)
            ' A row showing "0" stays at index 0 instead of going negative.
            If line > 0 Then
                line = line - 1
            End If
            Dim startOff As Integer = SyntaxEditorMain.Document.Lines(CInt(line)).StartOffset
            Dim Length As Integer = SyntaxEditorMain.Document.Lines(CInt(line)).EndOffset - startOff

            ' The whole line is highlighted, not just the error's range.
            AddIndicator(startOff, Length)

        End If
    End Sub


    ''' <summary>
    ''' Ignored unless the status bar is in dock-container layout. Tabs 0 and 1 show the first dock
    ''' item, and tab 1 also refreshes the browser preview; any other tab shows the second dock
    ''' item.
    ''' </summary>
    Private Sub TabControl_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabControl.SelectedTabChanged
        If BarStatus.LayoutType <> DevComponents.DotNetBar.eLayoutType.DockContainer Then Return
        If TabControl.SelectedTabIndex = 0 Then
            BarStatus.SelectedDockContainerItem = DockContainerItem1
        ElseIf TabControl.SelectedTabIndex = 1 Then
            BarStatus.SelectedDockContainerItem = DockContainerItem1
            HTMLOpenNewDoc()
        Else
            BarStatus.SelectedDockContainerItem = DockContainerItem2
        End If

    End Sub
    Private Sub HTMLOpenNewDoc()
        ' Before the browser has a document (navigation is asynchronous), the text is handed over
        ' as DocumentText, which the browser shows once its document exists.
        If WebBrowser1.Document Is Nothing Then
            WebBrowser1.DocumentText = SyntaxEditorMain.Document.Text
            Return
        End If
        Dim doc As HtmlDocument = WebBrowser1.Document
        ' The existing document is reopened and rewritten, so each visit to the preview tab shows
        ' the current editor text.
        doc.OpenNew(False)
        doc.Write(SyntaxEditorMain.Document.Text)
        doc = Nothing
    End Sub

    ''' <summary>
    ''' Titles the status bar by the tab index: 0 is the document outline, any other index the XSD
    ''' outline.
    ''' </summary>
    Private Sub _TabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs)
        Dim Bar As TabStrip = CType(sender, TabStrip)
        If Bar.SelectedTabIndex = 0 Then
            BarStatus.Text = "Document Outline"
        Else
            BarStatus.Text = "XSD Outline"
        End If
    End Sub

    ''' <summary>
    ''' When a TabStrip is added, _TabChanged is subscribed to it and its Tabs are kept.
    ''' </summary>
    Private Sub Bar1_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
        If TypeOf e.Control Is TabStrip Then
            Dim Bar As TabStrip = CType(e.Control, TabStrip)
            AddHandler Bar.SelectedTabChanged, New DevComponents.DotNetBar.TabStrip.SelectedTabChangedEventHandler(AddressOf _TabChanged)
            _tabcollection = Bar.Tabs

        End If

    End Sub
    ''' <summary>
    ''' Set only at the end of Load, so the AutoHide assignment during Load does not write the user
    ''' setting back.
    ''' </summary>
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' The XHTML schema is loaded and then ToggleXSD(False) returns to the first tab, undoing the
    ''' True that OpenHTMLSchema passes.
    ''' </summary>
    Private Sub EditXML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenHTMLSchema()
        ToggleXSD(False)
        BarStatus.AutoHide = PlusHost.main.ErrorListAutohide
        _isLoaded = True
    End Sub
    Friend Overrides Function GetDocType() As String
        ' The extension this editor reports for its documents.
        Return ".htm"
    End Function

#Region "Status Functions"
    ''' <summary>
    ''' Returns Nothing for the preview tab and for any index other than 0, 1 or 2.
    ''' </summary>
    Private Function GetActiveEditor() As SyntaxEditor
        Dim edit As SyntaxEditor = Nothing
        Select Case TabControl.SelectedTabIndex
            Case 0
                edit = SyntaxEditorMain
            Case 1
                edit = Nothing
            Case 2
                edit = xsdEditor
        End Select

        Return edit
    End Function
    ''' <summary>
    ''' Persists the auto-hide choice both as a user setting and on the host, so other editors start
    ''' with the same state.
    ''' </summary>
    Private Sub BarStatus_AutoHideChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarStatus.AutoHideChanged
        If _isLoaded Then
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ErrorListAutoHide, BarStatus.AutoHide)
            PlusHost.main.ErrorListAutohide = BarStatus.AutoHide
        End If

    End Sub
    ''' <summary>
    ''' Refreshes the view named by the new tab's text. Any other text refreshes all three, and
    ''' exceptions are logged rather than raised.
    ''' </summary>
    Private Sub BarStatus_DockTabChange(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.DockTabChangeEventArgs) Handles BarStatus.DockTabChange
        Try
            BarStatus.Text = e.NewTab.Text
            If e.NewTab.Text = "Error List" Then
                UpdateErrorsList()
            ElseIf e.NewTab.Text = "XML" Then
                UpdateXmlDocumentOutline()
            ElseIf e.NewTab.Text = "XSD" Then
                UpdateXsdDocumentOutline()
            Else
                UpdateXsdDocumentOutline()
                UpdateXmlDocumentOutline()
                UpdateErrorsList()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub


#End Region
End Class
