' Hosts an XML editor with an optional XSD schema editor, plus a docked bar that shows document
' outlines and a syntax error list. The constructor shares one schema-validating XmlSyntaxLanguage
' between the two editors and attaches an XmlSchemaResolver to the main editor only. The ribbon
' buttons fill the resolver from a bundled or user-chosen XSD, or clear it, and ToggleXSD shows or
' hides the schema tab to match. Editor UserInterfaceUpdate events and dock tab changes refresh
' the outline trees and the error list from each document's SemanticParseData. The main tab index
' and the dock panel are kept in step by the tab change handlers.
Imports System.Xml
Imports ActiproSoftware.SyntaxEditor
Imports System.IO
Imports System.Collections.Generic
Imports ICSharpCode
Imports ActiproSoftware.SyntaxEditor.Addons.Xml
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet

Partial Class EditXML
    Inherits UserControlEditorBase


#Region "Class Variables"

    ''' <summary>
    ''' Set from the Tabs of any TabStrip added to the bar in Bar1_ControlAdded.
    ''' </summary>
    Private _tabcollection As DevComponents.DotNetBar.TabsCollection
    ''' <summary>
    ''' Attached only to the main editor's LanguageData, so schemas loaded here apply to the XML
    ''' document and not to the XSD editor.
    ''' </summary>
    Private _schemaResolver As XmlSchemaResolver
    ''' <summary>
    ''' Set true at the end of EditXML_Load, so that applying the saved AutoHide value during load
    ''' is not written back by BarStatus_AutoHideChanged.
    ''' </summary>
    Private _isLoaded As Boolean = False 'Don't process changes during load

    Private Enum AppAction
        OpenXml
        OpenSchema
        XsdSchema
        XsltSchema
        DynamicLanguageSchema
        ClearSchema
        Help
    End Enum

#End Region
#Region "Constructors"

    ''' <summary>
    ''' Moves SyntaxEditorMain from the control itself into TabControlPanel1 and fills it, inside a
    ''' suspended layout so the move is laid out once. The same XmlSyntaxLanguage instance, with
    ''' schema validation on, is given to both editors, and both use automatic outlining.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        MyBase.New()
        _parent = CType(parent, PSPlusApp)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.Controls.Remove(Me.SyntaxEditorMain)
        Me.TabControlPanel1.Controls.Add(Me.SyntaxEditorMain)
        Me.SyntaxEditorMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SyntaxEditorMain.BringToFront()
        UserControlErrorList1.ErrorOn = True
        ' Start the semantic parser
        SemanticParserService.Start()
        Dim y As New XmlSyntaxLanguage
        y.SchemaValidationEnabled = True
        Me.SyntaxEditorMain.Document.Language = y
        Me.SyntaxEditorMain.Document.Outlining.Mode = ActiproSoftware.SyntaxEditor.OutliningMode.Automatic
        Me.xsdEditor.Document.Language = y
        Me.xsdEditor.Document.Outlining.Mode = ActiproSoftware.SyntaxEditor.OutliningMode.Automatic

        ' Add the schema resolver
        _schemaResolver = New XmlSchemaResolver
        Me.SyntaxEditorMain.Document.LanguageData = _schemaResolver

        ' Use the SyntaxEditor reflection images
        Me.xmlDocumentOutlineTreeView.ImageList = SyntaxEditor.ReflectionImageList
        Me.xsdDocumentOutlineTreeView.ImageList = SyntaxEditor.ReflectionImageList
        Me.TabControlPanel1.ResumeLayout()
        Me.ResumeLayout()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns the locked icon variant when the document is read-only.
    ''' </summary>
    Friend Overrides Function GetIcon() As System.Drawing.Image
        If _readonly Then
            Return My.Resources.document_xml_new_locked
        Else
            Return My.Resources.document_xml_new
        End If
    End Function
    ''' <summary>
    ''' The _merged flag keeps the ribbon bars from being merged twice. After merging, the Start tab
    ''' is selected when no tab was remembered, or when the remembered tab name ends in ".start"
    ''' (any case); otherwise the ribbon keeps its current selection.
    ''' </summary>
    Public Overrides Sub ShowMenu()
        Me.ActiveControl = Me.SyntaxEditorMain
        If Not _parent Is Nothing AndAlso Not _merged Then
            _merged = True
            Dim ribbonControl As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl, DevComponents.DotNetBar.RibbonControl)
            Me.Start.MergeRibbonBars(ribbonControl)
            If GlobalVars.selectedTab Is Nothing Then
                ribbonControl.SelectedRibbonTabItem = Me.Start.RibbonTabItem
            Else
                If (GlobalVars.selectedTab.ToLower.EndsWith(".start")) Then
                    ribbonControl.SelectedRibbonTabItem = Me.Start.RibbonTabItem
                End If
            End If
            ribbonControl.RecalcLayout()
        End If
    End Sub
    ''' <summary>
    ''' The selected tab name is saved to GlobalVars.selectedTab before the merged bars are removed,
    ''' so ShowMenu can restore it. Removing them can leave nothing selected, hence the second check
    ''' that falls back to the first visible tab.
    ''' </summary>
    Public Overrides Sub HideMenu()
        If Not _parent Is Nothing AndAlso _merged Then
            _merged = False
            Dim ribbonControl As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl, DevComponents.DotNetBar.RibbonControl)
            If ribbonControl.SelectedRibbonTabItem Is Nothing Then
                ribbonControl.SelectFirstVisibleRibbonTab()
            Else
                GlobalVars.selectedTab = ribbonControl.SelectedRibbonTabItem.Name
            End If
            Me.Start.RemoveMergedRibbonBars(ribbonControl)
            If ribbonControl.SelectedRibbonTabItem Is Nothing Then
                ribbonControl.SelectFirstVisibleRibbonTab()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each UI update of the main editor rebuilds both its outline and the error list.
    ''' </summary>
    Private Sub SyntaxEditorMain_UserInterfaceUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles SyntaxEditorMain.UserInterfaceUpdate
        UpdateXmlDocumentOutline()
        UpdateErrorsList()
    End Sub

    Private Sub xsdEditor_UserInterfaceUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles xsdEditor.UserInterfaceUpdate
        UpdateXsdDocumentOutline()
    End Sub

    ''' <summary>
    ''' Does nothing while BarStatus is hidden. UpdateErrorsList hides it when there is no parse
    ''' data, so the outline stays stale until the bar is shown again.
    ''' </summary>
    Public Sub UpdateXmlDocumentOutline()
        If Not Me.BarStatus.Visible Then Exit Sub
        ' If SemanticParseData is not an XmlDocument then clear the tree
        If (TypeOf (SyntaxEditorMain.Document.SemanticParseData) Is ICompilationUnit) Then
            Dim xmlDocument As ICompilationUnit = CType((SyntaxEditorMain.Document.SemanticParseData), ICompilationUnit)
            Dim documentOutlineUpdater As New PSP.SimpleLanguage.Ast.DocumentOutlineUpdater(SyntaxEditorMain.Document.Guid, Me.xmlDocumentOutlineTreeView)
            documentOutlineUpdater.Process(xmlDocument)
        Else
            Me.xmlDocumentOutlineTreeView.Nodes.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Unlike the XML outline, this refreshes even while BarStatus is hidden.
    ''' </summary>
    Public Sub UpdateXsdDocumentOutline()
        ' If SemanticParseData is not an XmlDocument then clear the tree
        If (TypeOf (Me.xsdEditor.Document.SemanticParseData) Is ICompilationUnit) Then
            Dim xmlDocument As ICompilationUnit = CType((Me.xsdEditor.Document.SemanticParseData), ICompilationUnit)
            ' Update the document outline
            Dim documentOutlineUpdater As New SimpleLanguage.Ast.DocumentOutlineUpdater(Me.xsdEditor.Document.Guid, Me.xsdDocumentOutlineTreeView)
            documentOutlineUpdater.Process(xmlDocument)
        Else
            Me.xsdDocumentOutlineTreeView.Nodes.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Layout is delegated to the inner tab control.
    ''' </summary>
    Public Overrides Sub RecalcLayout()
        TabControl.RecalcLayout()
    End Sub

    ''' <summary>
    ''' Loads the bundled XMLSchema.xsd from the host's XML folder into the XSD editor and the
    ''' resolver. A sample is offered only when the main document is empty and the user answers Yes.
    ''' A schema parse failure is reported but the XSD tab is still shown and this button checked.
    ''' </summary>
    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem2.Click
        Dim filepath As String
        filepath = System.IO.Path.Combine(PSP.Components.PlusHost.main._xmlpath, "XMLSchema.xsd")
        If File.Exists(filepath) Then
            If Me.SyntaxEditorMain.Document.Length = 0 AndAlso DevComponents.DotNetBar.MessageBoxEx.Show("Would you like to load a sample XML file for this schema?", "Editor", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.SyntaxEditorMain.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
            End If
        End If
        ' The schema path is rebuilt and checked again; a missing file here is reported as an
        ' installation error and nothing changes.
        filepath = System.IO.Path.Combine(PSP.Components.PlusHost.main._xmlpath, "XMLSchema.xsd")
        If File.Exists(filepath) Then
            Me.xsdEditor.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
            Try
                _schemaResolver.LoadSchema(Me.xsdEditor.Document.Text)
            Catch ex As Exception
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "An exception occurred while attempting to load the schema:" & ControlChars.NewLine & ex.Message, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Me.ButtonItem2.Checked = True
            Me.ButtonItem7.Checked = False
            Me.ButtonItem4.Checked = False
            ToggleXSD(True)
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("Installation Error - File not found: """ + filepath + """", "File missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ButtonItem2_Click, but the sample is XHTML.html and the schema XHTML.xsd.
    ''' </summary>
    Private Sub ButtonItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem7.Click
        Dim filepath As String
        filepath = System.IO.Path.Combine(PSP.Components.PlusHost.main._xmlpath, "XHTML.html")
        If File.Exists(filepath) Then
            If Me.SyntaxEditorMain.Document.Length = 0 AndAlso DevComponents.DotNetBar.MessageBoxEx.Show("Would you like to load a sample XML file for this schema?", "Editor", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.SyntaxEditorMain.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
            End If
        End If
        filepath = System.IO.Path.Combine(PSP.Components.PlusHost.main._xmlpath, "XHTML.xsd")
        If File.Exists(filepath) Then
            Me.xsdEditor.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
            Try
                _schemaResolver.LoadSchema(Me.xsdEditor.Document.Text)
            Catch ex As Exception
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "An exception occurred while attempting to load the schema:" & ControlChars.NewLine & ex.Message, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Me.ButtonItem2.Checked = False
            Me.ButtonItem7.Checked = True
            Me.ButtonItem4.Checked = False
            ToggleXSD(True)
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("Installation Error - File not found: """ + filepath + """", "File missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' A cancelled dialog returns before anything changes. Otherwise the file text is loaded into
    ''' the resolver, the XSD tab is shown, and all three schema buttons are unchecked, because a
    ''' custom schema matches none of them.
    ''' </summary>
    Private Sub ButtonItemLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemLoad.Click
        OpenFileDialog.Title = "Open Custom Schema"
        OpenFileDialog.Filter = "XSD document (*.xsd)|*.xsd"
        OpenFileDialog.FileName = ""
        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Me.xsdEditor.Document.LoadFile(OpenFileDialog.FileName, GlobalData.DetectEncoding(OpenFileDialog.FileName))
        Try
            _schemaResolver.LoadSchema(Me.xsdEditor.Document.Text)
        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, "An exception occurred while attempting to load the schema:" & ControlChars.NewLine & ex.Message, "Schema Load Exception", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ToggleXSD(True)
        Me.ButtonItem2.Checked = False
        Me.ButtonItem7.Checked = False
        Me.ButtonItem4.Checked = False
    End Sub
    ''' <summary>
    ''' Hides the XSD UI first, so the first tab is selected before the editor text and resolver
    ''' schemas are cleared. Only this button is left checked.
    ''' </summary>
    Private Sub ButtonItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem4.Click
        ToggleXSD(False)
        Me.xsdEditor.Document.Text = Nothing 'Clear editor
        _schemaResolver.ClearSchemas()
        Me.xsdEditor.Document.Filename = "(none)"
        Me.ButtonItem2.Checked = False
        Me.ButtonItem7.Checked = False
        Me.ButtonItem4.Checked = True
    End Sub

    ''' <summary>
    ''' With mode False the first tab and DockContainerItem1 are selected before the tab strip and
    ''' DockContainerItem2 are hidden, so no hidden tab stays selected.
    ''' </summary>
    Private Sub ToggleXSD(ByVal mode As Boolean)
        If mode = False Then
            Me.TabControl.SelectedTab = Me.TabItem1
            Me.BarStatus.SelectedDockContainerItem = Me.DockContainerItem1
        End If
        TabControl.TabStrip.Visible = mode
        DockContainerItem2.Visible = mode
        Me.BarStatus.RecalcLayout()
    End Sub

    ''' <summary>
    ''' Rebuilds the error list from the main document's SyntaxErrors, showing at most the first 100
    ''' errors. When the parse data is not a compilation unit, the list is emptied and BarStatus
    ''' hidden.
    ''' </summary>
    Public Sub UpdateErrorsList()
        Dim errors As System.Collections.IList = Nothing
        ' Indicators are cleared before every rebuild, so a highlight added by a double-click
        ' lasts only until the next update.
        Me.ClearIndicatorsInvoke()
        ' If SemanticParseData is not a compilation unit then clear the errors list
        If (TypeOf (SyntaxEditorMain.Document.SemanticParseData) Is ICompilationUnit) Then
            errors = CType(SyntaxEditorMain.Document.SemanticParseData, ICompilationUnit).SyntaxErrors
        End If
        If Not errors Is Nothing Then
            Me.UserControlErrorList1.errorsListViewEX.BeginUpdate()
            Me.UserControlErrorList1.errorsListViewEX.Items.Clear()
            For i As Integer = 0 To 99
                If i >= errors.Count Then Exit For
                Dim syntaxError As SyntaxError = CType(errors(i), SyntaxError)
                Dim sourcePos As DocumentPosition = SyntaxEditorMain.Document.OffsetToPosition(syntaxError.TextRange.StartOffset)
                Dim row As New System.Windows.Forms.ListViewItem(New String() {(sourcePos.Line + 1).ToString(), (sourcePos.Character + 1).ToString(), syntaxError.Message})
                ' The error's TextRange is stored on the row for later use.
                row.Tag = syntaxError.TextRange
                Me.UserControlErrorList1.errorsListViewEX.Items.Add(row)
            Next i
            Me.UserControlErrorList1.errorsListViewEX.EndUpdate()
            ' With no rows the message column is sized to its header, otherwise to the longest
            ' message.
            If Me.UserControlErrorList1.errorsListViewEX.Items.Count = 0 Then
                Me.UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
            Else
                Me.UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)
            End If
        Else
            Me.UserControlErrorList1.errorsListViewEX.Items.Clear()
            Me.BarStatus.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Only the first column (the line number) is used, not the stored TextRange. Row "3" maps to
    ''' Lines(2), and the whole of that line, start to end offset, is passed to AddIndicator.
    ''' </summary>
    Private Sub UserControlErrorList1_ErrorDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserControlErrorList1.ErrorDoubleClick
        Dim row As System.Windows.Forms.ListViewItem = Me.UserControlErrorList1.errorsListViewEX.HitTest(e.Location).Item
        If Not row Is Nothing Then
            ' Get line
            Dim rowNum As Object = Int32.Parse(row.Text)
            ' A value of 0 is left as is, so it still maps to the first line.
            If (rowNum > 0) Then
                rowNum = rowNum - 1
            End If
            Dim offset As Integer = Me.SyntaxEditorMain.Document.Lines(rowNum).StartOffset
            Dim length As Integer = Me.SyntaxEditorMain.Document.Lines(rowNum).EndOffset - offset
            Me.AddIndicator(offset, length)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the dock panel matched to the editor: tab 0 (XML) shows DockContainerItem1, any other
    ''' tab DockContainerItem2.
    ''' </summary>
    Private Sub TabControl_SelectedTabChanged(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabControl.SelectedTabChanged
        If TabControl.SelectedTabIndex = 0 Then
            BarStatus.SelectedDockContainerItem = DockContainerItem1
        Else
            BarStatus.SelectedDockContainerItem = DockContainerItem2
        End If
    End Sub
    ''' <summary>
    ''' Titles the bar by the strip's selected index: 0 is the document outline, anything else the
    ''' XSD outline.
    ''' </summary>
    Private Sub _TabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs)
        Dim tc As DevComponents.DotNetBar.TabStrip = CType(sender, DevComponents.DotNetBar.TabStrip)
        If tc.SelectedTabIndex = 0 Then
            BarStatus.Text = "Document Outline"
        Else
            BarStatus.Text = "XSD Outline"
        End If
    End Sub


    ''' <summary>
    ''' Only TabStrip controls are handled; each gets the _TabChanged handler, and the last one
    ''' added becomes _tabcollection.
    ''' </summary>
    Private Sub Bar1_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        If TypeOf e.Control Is DevComponents.DotNetBar.TabStrip Then
            Dim tc As DevComponents.DotNetBar.TabStrip = CType(e.Control, DevComponents.DotNetBar.TabStrip)
            AddHandler tc.SelectedTabChanged, AddressOf _TabChanged
            _tabcollection = tc.Tabs
        End If
    End Sub
    ''' <summary>
    ''' The XSD UI starts hidden, and the host's auto-hide setting is applied before _isLoaded is
    ''' set, so that assignment is not saved back as a user change.
    ''' </summary>
    Private Sub EditXML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DockContainerItem3.DefaultFloatingSize = New System.Drawing.Size(800, 400)
        ToggleXSD(False)
        Me.BarStatus.AutoHide = PSP.Components.PlusHost.main.ErrorListAutohide
        _isLoaded = True
    End Sub

    ''' <summary>
    ''' Default extension for documents of this editor.
    ''' </summary>
    Friend Overrides Function GetDocType() As String
        Return ".xml"
    End Function
    ''' <summary>
    ''' Index 0 is the XML editor and 1 the XSD editor; any other index gives Nothing, which callers
    ''' must handle.
    ''' </summary>
    Private Function GetActiveEditor() As SyntaxEditor
        Select Case Me.TabControl.SelectedTabIndex
            Case 0
                Return Me.SyntaxEditorMain
            Case 1
                Return Me.xsdEditor
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

    ''' <summary>
    ''' After loading, the user's choice is saved to user settings and to the host, so other editors
    ''' read the same value.
    ''' </summary>
    Private Sub BarStatus_AutoHideChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarStatus.AutoHideChanged
        If Me._isLoaded Then
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ErrorListAutoHide, BarStatus.AutoHide)
            PSP.Components.PlusHost.main.ErrorListAutohide = BarStatus.AutoHide
        End If
    End Sub

    ''' <summary>
    ''' The bar title follows the new tab, and only the view named by that tab's text is refreshed.
    ''' Any other tab text refreshes both outlines and the error list. Exceptions are written to the
    ''' log and not rethrown, so a failed refresh does not break tab switching.
    ''' </summary>
    Private Sub BarStatus_DockTabChange(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.DockTabChangeEventArgs) Handles BarStatus.DockTabChange
        Try
            Me.BarStatus.Text = e.NewTab.Text
            If e.NewTab.Text = "Error List" Then
                Me.UpdateErrorsList()
                Exit Sub
            End If
            If e.NewTab.Text = "XML" Then
                Me.UpdateXmlDocumentOutline()
                Exit Sub
            End If
            If e.NewTab.Text = "XSD" Then
                Me.UpdateXsdDocumentOutline()
                Exit Sub
            End If
            ' Order matters: UpdateErrorsList can hide BarStatus, which would stop the XML outline
            ' update if it ran later.
            Me.UpdateXsdDocumentOutline()
            Me.UpdateXmlDocumentOutline()
            Me.UpdateErrorsList()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub

End Class
