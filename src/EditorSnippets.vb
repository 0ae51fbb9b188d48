' Hosts a two-tab snippet editor: the first tab edits the code and the title, description, author,
' shortcut and language boxes, and the second shows the same snippet as XML. Loading a snippet
' puts its code text in the main editor and turns each declaration's $id$ marker into a
' highlighted field span through AddField and AddFieldIndicator. Each span's Tag holds the field's
' value and tooltip. Entering the XML tab and SaveSnippet run the reverse: each span becomes a
' $paramN$ marker plus a literal declaration, and the result is written as snippet XML. Both
' directions pass through one temp file created in the constructor, and the main document's
' Modified flag is the dirty flag for the whole control.
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Shared
Imports ActiproSoftware.SyntaxEditor.Addons.Xml
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.Xml.Dom
Imports PSP.Components.EditorSnapin

Class EditorSnippets

    ''' <summary>
    ''' Last snippet parsed in, replaced on each load; the save paths build a fresh snippet from the
    ''' form and do not read it.
    ''' </summary>
    Private _snippet As CodeSnippet
    ''' <summary>
    ''' These strings mirror the text boxes as of the last load; saving reads the text boxes
    ''' themselves, not these fields.
    ''' </summary>
    Private _snippetTitle As String = ""
    Private _snippetDescription As String = ""
    Private _snippetAuthor As String = ""
    Private _snippetShortcut As String = ""
    Private _codeLanguage As String = ""
    Dim _tabcollection As DevComponents.DotNetBar.TabsCollection
    Dim _schemaResolver As XmlSchemaResolver
    ''' <summary>
    ''' Path of the temp file that every XML round trip writes to and reads back from; it is set
    ''' once in the constructor.
    ''' </summary>
    Dim _TempScriptName As String

    ' List of possible application actions
    Private Enum AppAction
        OpenXml
        OpenSchema
        XsdSchema
        XsltSchema
        DynamicLanguageSchema
        ClearSchema
        Help
    End Enum

    ''' <summary>
    ''' Builds the main editor's language from the parent control.
    ''' </summary>
    Dim WithEvents languageHelper As PSP.Components.EditorSnapin.PSLanguage

    Public Sub New(ByVal parent As Object)
        MyBase.New()

        Try
            _parent = parent
            'This call is required by the Windows Form Designer.
            Me.InitializeComponent()
            Me.SuspendLayout()
            Me.TabControlPanel1.SuspendLayout()
            ' The designer places SyntaxEditorMain on the form itself. Moving it into
            ' TabControlPanel1 puts it in the first tab, which GetActiveEditor treats as index 0.
            Me.Controls.Remove(Me.SyntaxEditorMain)
            Me.TabControlPanel1.Controls.Add(Me.SyntaxEditorMain)
            Me.SyntaxEditorMain.Dock = DockStyle.Fill
            Me.SyntaxEditorMain.BringToFront()

            SemanticParserService.Start()

            'Set initial language to XML
            Dim xmllang As New XmlSyntaxLanguage()
            xmllang.SchemaValidationEnabled = True
            XMLEditor.Document.Language = xmllang

            'Set code outlining to manual, indicators will be used to
            'control the outlining instead of the keywords used in the
            'language
            XMLEditor.Document.Outlining.Mode = OutliningMode.Manual

            languageHelper = New PSP.Components.EditorSnapin.PSLanguage(_parent)

            Me.SyntaxEditorMain.Document.Language.IsUpdating = True
            Me.SyntaxEditorMain.Document.Language = languageHelper.DefineLanguage()
            ' Case correction applies only to text the user edits, so loaded snippet text keeps
            ' its casing.
            Me.SyntaxEditorMain.Document.AutoCaseCorrectOnlyOnModification = True
            Me.SyntaxEditorMain.Document.AutoCaseCorrectEnabled = True
            Me.SyntaxEditorMain.Document.Outlining.Mode = OutliningMode.Manual
            Me.SyntaxEditorMain.Document.Language.IsUpdating = False


            ' The temp file takes the ".snippet" extension, the same one GetDocType reports.
            _TempScriptName = GlobalData.GetTempScriptName(".TempScript", ".snippet")
            ' The name is taken only once its file is on disk: the next editor gets its own.
            IO.File.WriteAllText(_TempScriptName, "")
            Me.TabControlPanel1.ResumeLayout()
            Me.ResumeLayout()

        Catch ex As Exception
            ' Setup failures are only logged, so the control is still created, possibly without
            ' its languages or temp file.
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the form and both editors from an already parsed snippet plus its raw XML source.
    ''' </summary>
    Public Sub setupSnippet(ByVal snippet As CodeSnippet, ByVal source As String)
        Try

            ' A Nothing snippet leaves the control untouched.
            If (Not (snippet Is Nothing)) Then
                _snippet = snippet
                Dim _indicatorLayer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
                Dim text As String = snippet.CodeText
                ' The code text goes in before the fields are added, because AddField finds each
                ' field by searching this text for its marker.
                Me.SyntaxEditorMain.Document.Text = text
                _snippetTitle = snippet.Title
                _snippetDescription = snippet.Description
                _snippetAuthor = snippet.Author
                _snippetShortcut = snippet.Shortcut
                _codeLanguage = _snippet.CodeLanguage

                txtTitle.Text = _snippetTitle
                txtDescription.Text = _snippetDescription
                txtAuthor.Text = _snippetAuthor
                txtShortcut.Text = _snippetShortcut
                ComboBoxCodeLanguage.Text = _codeLanguage


                ' The source is shown as it is and not parsed here, so the XML tab and the form
                ' can differ until the tabs are switched.
                Me.XMLEditor.Document.Text = source

                ' Each declaration's ID becomes its marker; an ID of "path" is searched for as
                ' "$path$".
                For Each decl As CodeSnippetDeclaration In snippet.Declarations


                    Dim id As String = "$" & decl.ID & "$"
                    Dim def As String = decl.Default
                    Dim tooltip As String = decl.ToolTip

                    AddField(id, def, tooltip)

                Next
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Turns the first occurrence of a marker into a field. It replaces the marker with the default
    ''' text, selects that text and wraps it in a field span whose Tag records the default and
    ''' tooltip. Any exception is logged and not raised.
    ''' </summary>
    Friend Sub AddField(ByVal id As String, ByVal def As String, ByVal tooltip As String)
        Try
            Dim findReplaceOptions As New FindReplaceOptions()
            findReplaceOptions.ChangeSelection = True
            findReplaceOptions.FindText = id
            findReplaceOptions.MatchCase = False
            findReplaceOptions.SearchType = FindReplaceSearchType.Normal

            ' The search restarts from the document start on every call and takes the first match.
            ' Later copies of the same $id$ therefore stay as plain text, and the match is not
            ' case-sensitive.
            Me.SyntaxEditorMain.SelectedView.Selection.MoveToDocumentStart()

            Dim results As FindReplaceResultSet = Me.SyntaxEditorMain.SelectedView.FindReplace.Find(findReplaceOptions)

            ' Line breaks in the default become a single LF, so the length used to reselect the
            ' text counts one character per break.
            def = def.Replace(vbNewLine, Chr(10))

            If results.Count > 0 Then
                ' Typing over the found marker leaves the caret after the inserted text, so
                ' stepping back def.Length reselects exactly that text. For example, "$name$" at
                ' offset 10 with the default "foo" becomes "foo" at 10–13, the caret sits at 13,
                ' and SelectRange(10, 3) selects it.
                Me.SyntaxEditorMain.SelectedView.SelectedText = def

                Me.SyntaxEditorMain.SelectedView.Selection.SelectRange(Me.SyntaxEditorMain.SelectedView.Selection.StartOffset - def.Length, def.Length)
                ' AddFieldIndicator gives the span an empty Tag. Here it is replaced by a 1-based
                ' Collection: item 1 is the default value and item 2 is the tooltip. AddFieldDesc
                ' and the serialising loops read the items in that order.
                Dim snippetIndicator As ActiproSoftware.SyntaxEditor.Indicator = AddFieldIndicator()
                Dim details As Collection = New Collection
                details.Add(def)
                details.Add(tooltip)
                snippetIndicator.Tag = details
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Shows the locked icon while the control is read-only.
    ''' </summary>
    Friend Overrides Function GetIcon() As Image
        If _readonly Then
            Return My.Resources.text_marked_locked
        Else
            Return My.Resources.text_marked
        End If

    End Function

    Public Sub OpenFile(ByVal path As String)
        _parent.OpenFile(path)
    End Sub

    ''' <summary>
    ''' Focuses the main editor and merges this control's ribbon bars into the parent's ribbon.
    ''' </summary>
    Public Overrides Sub ShowMenu()
        Me.ActiveControl = SyntaxEditorMain
        ' _merged makes the merge happen once until HideMenu clears it, so activating the control
        ' again does not add the bars twice.
        If Not _parent Is Nothing AndAlso Not _merged Then
            _merged = True
            Dim my_ribbon As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl(), DevComponents.DotNetBar.RibbonControl)
            Me.Snippets.MergeRibbonBars(my_ribbon)
            ' Select proper tab on ribbon
            If GlobalVars.selectedTab Is Nothing Then
                my_ribbon.SelectedRibbonTabItem = Me.Snippets.RibbonTabItem
            Else
                If GlobalVars.selectedTab.ToLower.EndsWith(".snippets") Then
                    my_ribbon.SelectedRibbonTabItem = Me.Snippets.RibbonTabItem
                End If
            End If

            my_ribbon.RecalcLayout()
        End If
    End Sub

    ''' <summary>
    ''' Undoes ShowMenu's merge, but only when one is in place.
    ''' </summary>
    Public Overrides Sub HideMenu()
        If Not _parent Is Nothing AndAlso _merged Then
            _merged = False
            ' Remove merged bars of ribbon
            ' Store reference to selected ribbon tab item so unmerge
            ' Does not create new tab for this UC

            Dim my_ribbon As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl(), DevComponents.DotNetBar.RibbonControl)
            If my_ribbon.SelectedRibbonTabItem Is Nothing Then
                my_ribbon.SelectFirstVisibleRibbonTab()
            Else
                ' The selected tab's name is stored before the bars are removed, for ShowMenu to
                ' use on its next merge.
                GlobalVars.selectedTab = my_ribbon.SelectedRibbonTabItem.Name
            End If

            Me.Snippets.RemoveMergedRibbonBars(my_ribbon)
            ' Change ribbon tab to first tab to avoid problems
            If my_ribbon.SelectedRibbonTabItem Is Nothing Then
                my_ribbon.SelectFirstVisibleRibbonTab()
            End If
        End If
    End Sub

    Public Overrides Sub RecalcLayout()
        Me.TabControl.RecalcLayout()
    End Sub

    Friend Overrides Function GetDocType() As String
        Return ".snippet"
    End Function

    ''' <summary>
    ''' Maps the selected tab to its editor: 0 is the main editor and 1 is the XML editor. Any other
    ''' index gives Nothing.
    ''' </summary>
    Private Function GetActiveEditor() As SyntaxEditor
        Select Case Me.TabControl.SelectedTabIndex
            Case 0 : Return Me.SyntaxEditorMain
            Case 1 : Return Me.XMLEditor
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' On a right click, enables the field menu items according to what lies under the pointer,
    ''' then shows the context menu there.
    ''' </summary>
    Public Overrides Sub SyntaxEditorMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = MouseButtons.Right Then
            Dim target As SyntaxEditorHitTestTarget = Me.SyntaxEditorMain.HitTest(e.Location).Target

            ' There are three outcomes. If the pointer is inside a field, Edit and Delete are
            ' enabled and that field becomes _currentIndicator. If it is on a snippet span that no
            ' field covers, or no field layer exists, only New Field is enabled. Anywhere else,
            ' all three items are disabled.
            If target = SyntaxEditorHitTestTarget.CodeSnippetSpan Then
                Dim layer As SpanIndicatorLayer = Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
                If Not (layer Is Nothing) Then
                    Dim offset As Integer = Me.SyntaxEditorMain.SelectedView.LocationToOffset(e.Location)
                    ' The click point becomes a document offset and then a line, so only
                    ' indicators on that line are checked.
                    Dim linenum As Integer = Me.SyntaxEditorMain.Document.OffsetToPosition(offset).Line

                    If linenum <= Me.SyntaxEditorMain.Document.Lines.Count And linenum > -1 Then
                        Dim snippetIndicator As ActiproSoftware.SyntaxEditor.SpanIndicator

                        For Each snippetIndicator In Me.SyntaxEditorMain.Document.Lines(linenum).GetAllIndicators

                            If snippetIndicator.Name = "Snippet" Then
                                ' Both ends of the range are inclusive, so a click right at either
                                ' edge of a field still picks it.
                                If snippetIndicator.TextRange.StartOffset <= offset And snippetIndicator.TextRange.EndOffset >= offset Then
                                    ' Edit Details and Delete Field act on _currentIndicator
                                    ' later. When no field is hit it keeps its previous value.
                                    Me._currentIndicator = snippetIndicator
                                    Me.NewFieldToolStripMenuItem.Enabled = False
                                    Me.DeleteFieldDefinitionToolStripMenuItem.Enabled = True
                                    Me.EditDetailsToolStripMenuItem.Enabled = True
                                    Me.ContextMenuSnippet.Show(Me, e.Location)
                                    Exit Sub
                                End If
                            End If
                        Next
                        Me.NewFieldToolStripMenuItem.Enabled = True
                        Me.DeleteFieldDefinitionToolStripMenuItem.Enabled = False
                        Me.EditDetailsToolStripMenuItem.Enabled = False
                        Me.ContextMenuSnippet.Show(Me, e.Location)
                        Exit Sub
                    End If
                Else
                    Me.NewFieldToolStripMenuItem.Enabled = True
                    Me.DeleteFieldDefinitionToolStripMenuItem.Enabled = False
                    Me.EditDetailsToolStripMenuItem.Enabled = False
                    Me.ContextMenuSnippet.Show(Me, e.Location)
                    Exit Sub
                End If

            End If
            ' Reached for right clicks outside any snippet span, and for line numbers outside the
            ' accepted range.
            Me.NewFieldToolStripMenuItem.Enabled = False
            Me.DeleteFieldDefinitionToolStripMenuItem.Enabled = False
            Me.EditDetailsToolStripMenuItem.Enabled = False
            Me.ContextMenuSnippet.Show(Me, e.Location)
        End If
    End Sub

    Private Sub EditDetailsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditDetailsToolStripMenuItem.Click
        AddFieldDesc()
    End Sub

    ''' <summary>
    ''' Lets the user edit the value and tooltip of the field last picked by a right click, and
    ''' stores them in the field's Tag.
    ''' </summary>
    Friend Sub AddFieldDesc()

        If _currentIndicator Is Nothing Then
            Exit Sub
        End If

        Dim dlg As New dlgFieldDesc

        ' A Tag that is not a two-item Collection, such as the empty one AddFieldIndicator
        ' creates, prefills the value with the span's current text and leaves the tooltip blank.
        If TypeOf _currentIndicator.Tag Is Collection = False Then

            dlg.txtFieldValue.Text = SyntaxEditorMain.Document.GetSubstring(_currentIndicator.TextRange)

        ElseIf _currentIndicator.Tag.count <> 2 Then
            dlg.txtFieldValue.Text = SyntaxEditorMain.Document.GetSubstring(_currentIndicator.TextRange)

        Else
            ' Collection indexes start at 1: item 1 is the value and item 2 is the tooltip, as
            ' AddField stores them.
            dlg.txtFieldValue.Text = _currentIndicator.Tag(1)
            dlg.txtTooltipText.Text = _currentIndicator.Tag(2)


        End If

        Dim result As DialogResult

        result = dlg.ShowDialog()


        If (result = System.Windows.Forms.DialogResult.OK) Then

            Dim details As Collection = New Collection
            ' An empty value falls back to the span's current text, so the stored value is blank
            ' only when the span text is.
            If dlg.txtFieldValue.Text = "" Then
                details.Add(SyntaxEditorMain.Document.GetSubstring(_currentIndicator.TextRange))
            Else
                details.Add(dlg.txtFieldValue.Text)
            End If

            details.Add(dlg.txtTooltipText.Text)

            ' The Tag is replaced with a new two-item Collection, the shape the serialising loops
            ' look for.
            _currentIndicator.Tag = details

        End If


        dlg = Nothing
        ' The document is marked modified whether the dialog was accepted or cancelled.
        Me.SyntaxEditorMain.Document.Modified = True

    End Sub

    Friend Sub DefineSnippetProps(ByVal sender As Object, ByVal e As System.EventArgs)
        AddFieldDesc()
    End Sub

    ''' <summary>
    ''' Removes only the indicator picked by the last right click; the text it covered stays in the
    ''' document.
    ''' </summary>
    Private Sub DeleteField(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim layer As SpanIndicatorLayer = Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
        If Not (layer Is Nothing) Then
            layer.Remove(Me._currentIndicator)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the current selection, or the word at the caret, in a field span and returns that
    ''' span.
    ''' </summary>
    Private Function AddFieldIndicator() As ActiproSoftware.SyntaxEditor.Indicator

        Dim emptyselect As Boolean = (Me.SyntaxEditorMain.SelectedView.Selection.Length = 0)

        ' No selection exists; select word at caret
        If emptyselect Then
            ' With no selection, the word at the caret becomes the field's range.
            Me.SyntaxEditorMain.SelectedView.Selection.SelectWord()

            ' Check for somehow empty selection (can happen at end of file)
            If Me.SyntaxEditorMain.SelectedView.Selection.Length = 0 OrElse Me.SyntaxEditorMain.SelectedView.SelectedText.Trim() = "" Then
                MsgBox("You need to select code before you can convert your selection into a field.", vbSystemModal, "Select Code")
                ' Exit Function returns Nothing here, and no indicator is added.
                Exit Function
            End If
        End If

        ' Add range span indicator
        Dim indicator As New SnippetSpanIndicator(System.Drawing.Color.LightBlue)
        ' All fields live in the layer named "Snippet" at priority 300, and every other method
        ' finds them by that layer name.
        Me.AddSpanIndicator("Snippet", 300, indicator, Me.SyntaxEditorMain.SelectedView.Selection.TextRange)

        With indicator
            ' An empty Collection marks the span as a field with no details yet; AddField or
            ' AddFieldDesc fills it.
            indicator.Tag = New Collection
        End With
        ' Collapse selection
        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

        ' Let user type with single caret
        Me.SyntaxEditorMain.Focus()
        Me.SyntaxEditorMain.Document.Modified = True

        ' Return indicator
        Return indicator
    End Function

    Private Sub DeleteFieldDefinitionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteFieldDefinitionToolStripMenuItem.Click
        DeleteField(sender, e)


    End Sub

    ''' <summary>
    ''' Removes every field span and any smart tags but leaves the code text as it is, so field
    ''' values remain as plain text.
    ''' </summary>
    Private Sub ButtonDeleteAllSnippetFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeleteAllSnippetFields.Click
        If Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Count > 0 Then
            If Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet") IsNot Nothing Then
                Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet").Clear()
                Me.SyntaxEditorMain.IntelliPrompt.SmartTag.Clear()
                Me.SyntaxEditorMain.Document.Modified = True
            End If
        End If
    End Sub

    Private Sub ButtonNewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNewField.Click
        Me.AddFieldIndicator()
    End Sub


#Region "Custom Exposed Functions to manipulate items on the editor"

    ''' <summary>
    ''' Writes the form as snippet XML to filename, then refreshes the shared snippet lists and the
    ''' tree node for that file.
    ''' </summary>
    Friend Sub SaveSnippet(ByVal filename As String)


        ' A blank or whitespace-only title stops the save before anything is written.
        If txtTitle.Text.Trim = "" Then
            MsgBox("Please specify a title for your snippet before saving it!", vbSystemModal)
            Exit Sub
        End If

        ' When the XML tab is showing, its text is first parsed back into the form so that XML
        ' edits are saved. Otherwise the form is saved as it stands and the XML editor's text is
        ' not read.
        If TabControl.SelectedTab.Text = "XML" Then
            Dim xmlWriter As System.IO.StreamWriter = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileWriter(_TempScriptName, False, GlobalData.DetectEncoding(_TempScriptName))
            xmlWriter.Write(Me.XMLEditor.Document.Text)
            xmlWriter.Close()
            Dim snippet As CodeSnippet = CodeSnippet.LoadFromXml(_TempScriptName, False)(0)
            If (Not (snippet Is Nothing)) Then
                _snippet = snippet
                Dim text As String = snippet.CodeText
                Me.SyntaxEditorMain.Document.Text = text
                _snippetTitle = snippet.Title
                _snippetDescription = snippet.Description
                _snippetAuthor = snippet.Author
                _snippetShortcut = snippet.Shortcut
                _codeLanguage = snippet.CodeLanguage

                txtTitle.Text = _snippetTitle
                txtDescription.Text = _snippetDescription
                txtAuthor.Text = _snippetAuthor
                txtShortcut.Text = _snippetShortcut
                ComboBoxCodeLanguage.Text = _codeLanguage

                For Each decl As CodeSnippetDeclaration In snippet.Declarations


                    Dim id As String = "$" & decl.ID & "$"
                    Dim def As String = decl.Default
                    Dim tooltip As String = decl.ToolTip

                    AddField(id, def, tooltip)

                Next
            End If

        End If


        Dim scriptText As String = ""
        Dim newindex As Integer = 0
        scriptText = Me.SyntaxEditorMain.Document.Text
        Dim offsetpos As Integer = -1
        ' Indicator offsets are applied directly to this string, so it is first normalised to one
        ' LF per line break.
        scriptText = scriptText.Replace(vbNewLine, Chr(10))

        ' Empty or whitespace-only code returns without saving and without a message.
        If scriptText.Trim = "" Then
            Exit Sub
        End If

        Dim snippetLayer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
        Dim Declarations2 As New Collection
        Dim document2 As New TextRange(0, SyntaxEditorMain.Document.Length)

        If Not (snippetLayer Is Nothing) Then
            Dim i As Integer = 0

            ' Fields are numbered param1, param2 and so on, in the order the layer returns them
            ' over the whole document.
            For Each indicator As SpanIndicator In snippetLayer.GetIndicatorsForTextRange(document2)
                Dim previousText As String
                i = i + 1
                previousText = Me.SyntaxEditorMain.Document.GetSubstring(indicator.TextRange)

                Dim defaultText As String = ""

                ' When the Tag holds a value and a tooltip, those are used. Any other Tag keeps
                ' the span text as the value and an empty tooltip.
                If TypeOf (indicator.Tag) Is Collection Then

                    If indicator.Tag.count = 2 Then
                        previousText = indicator.Tag(1)
                        defaultText = indicator.Tag(2)

                    End If


                End If

                'Add new code fragement to insert
                Dim code As CodeSnippetLiteral = New CodeSnippetLiteral("param" & i, previousText, defaultText)
                code.Editable = True
                Declarations2.Add(code)

                'Insert new marker
                Dim originalText As String = Me.SyntaxEditorMain.Document.GetSubstring(indicator.TextRange)
                Dim newText As String = "$param" & CStr(i) & "$"

                ' newindex is the running length change from earlier replacements, and it shifts
                ' this span's offsets into the rewritten string. For example, in "Get-Item foo
                ' bar" with fields on "foo" (9–12) and "bar" (13–16), the first becomes
                ' "$param1$", so newindex = 0 − 3 + 8 = 5 and the second is cut at 18–21. This
                ' holds only while fields come in ascending order and do not overlap.
                Dim lowerstring As Integer = indicator.TextRange.StartOffset + newindex
                Dim upperstring As Integer = indicator.TextRange.EndOffset + newindex
                scriptText = scriptText.Substring(0, lowerstring) + newText + scriptText.Substring(upperstring)
                newindex = newindex - originalText.Length + newText.length
                If offsetpos > indicator.TextRange.StartOffset Then
                    offsetpos = offsetpos + newindex
                End If
            Next
        End If

        ' The snippet is rebuilt from the text boxes and not from _snippet, so only what the form
        ' shows is saved.
        Dim code1 As CodeSnippet = New CodeSnippet(Me.txtTitle.Text, Me.ComboBoxCodeLanguage.Text, scriptText)

        code1.Description = Me.txtDescription.Text
        code1.Shortcut = Me.txtShortcut.Text
        code1.Author = Me.txtAuthor.Text
        code1.CodeKind = CStr(offsetpos)
        code1.SnippetTypes = CodeSnippetTypes.Expansion

        For Each decl As CodeSnippetDeclaration In Declarations2
            code1.Declarations.add(decl)
        Next
        ' Line breaks go back to CRLF only after all offset arithmetic on the LF-only text is
        ' finished.
        code1.CodeText = code1.CodeText.Replace(Chr(10), vbNewLine)

        Try
            ' A failed write shows a message and returns, leaving Modified set and the snippet
            ' lists unrefreshed.
            code1.SaveToXml(filename)
        Catch ex As Exception
            MsgBox("Unable to save " & filename, vbSystemModal)
            Exit Sub
        End Try

        ' After a successful write the dirty flag is cleared, the shared snippet collections are
        ' reloaded, and the snippets tree updates the node for this file.
        Me.SyntaxEditorMain.Document.Modified = False
        GlobalVars._PSCodeSnippets = FolderFactory.GetSnippetsAll()
        GlobalVars._snippetRoot = FolderFactory.GetSnippetsAll()
        GlobalVars._mainapp.UserControlSnippets.updateSnippetNode(filename)

    End Sub

#End Region

    Private Sub NewFieldToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFieldToolStripMenuItem.Click
        AddFieldIndicator()

    End Sub

    Private Sub TabControl_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabControl.SelectedTabChanged
        ' Entering the XML tab serialises the form through the temp file so the XML shown is what
        ' SaveToXml writes; leaving it parses that XML back into the form, or, when it is malformed or
        ' holds no snippet, says so and leaves the form as it was.
        If e.NewTab.Text = "XML" Then

            Dim scriptText As String = ""
            Dim newindex As Integer = 0
            scriptText = Me.SyntaxEditorMain.Document.Text
            Dim offsetpos As Integer = -1
            scriptText = scriptText.Replace(vbNewLine, Chr(10))

            ' With no code text nothing is serialised, and the XML tab keeps what it last showed.
            If scriptText.Trim = "" Then
                Exit Sub
            End If

            Dim snippetLayer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Snippet")
            Dim Declarations2 As New Collection
            Dim document2 As New TextRange(0, SyntaxEditorMain.Document.Length)

            If Not (snippetLayer Is Nothing) Then
                Dim i As Integer = 0

                ' This loop and the snippet building below repeat SaveSnippet step for step. A
                ' change to one has to be copied to the other, or the XML tab and the saved file
                ' will differ.
                For Each indicator As SpanIndicator In snippetLayer.GetIndicatorsForTextRange(document2)
                    Dim previousText As String
                    i = i + 1
                    previousText = Me.SyntaxEditorMain.Document.GetSubstring(indicator.TextRange)

                    Dim defaultText As String = ""

                    If TypeOf (indicator.Tag) Is Collection Then

                        If indicator.Tag.count = 2 Then
                            previousText = indicator.Tag(1)
                            defaultText = indicator.Tag(2)

                        End If


                    End If

                    'Add new code fragement to insert
                    Dim code As CodeSnippetLiteral = New CodeSnippetLiteral("param" & i, previousText, defaultText)
                    code.Editable = True
                    Declarations2.Add(code)

                    'Insert new marker
                    Dim originalText As String = Me.SyntaxEditorMain.Document.GetSubstring(indicator.TextRange)
                    Dim newText As String = "$param" & CStr(i) & "$"

                    Dim lowerstring As Integer = indicator.TextRange.StartOffset + newindex
                    Dim upperstring As Integer = indicator.TextRange.EndOffset + newindex
                    scriptText = scriptText.Substring(0, lowerstring) + newText + scriptText.Substring(upperstring)
                    newindex = newindex - originalText.Length + newText.length
                    If offsetpos > indicator.TextRange.StartOffset Then
                        offsetpos = offsetpos + newindex
                    End If
                Next
            End If

            Dim code1 As CodeSnippet = New CodeSnippet(Me.txtTitle.Text, Me.ComboBoxCodeLanguage.Text, scriptText)

            code1.Description = Me.txtDescription.Text
            code1.Shortcut = Me.txtShortcut.Text
            code1.Author = Me.txtAuthor.Text
            code1.CodeKind = CStr(offsetpos)
            code1.SnippetTypes = CodeSnippetTypes.Expansion

            For Each decl As CodeSnippetDeclaration In Declarations2
                code1.Declarations.add(decl)
            Next
            code1.CodeText = code1.CodeText.Replace(Chr(10), vbNewLine)

            ' Unlike in SaveSnippet, a failed write here is not caught.
            code1.SaveToXml(_TempScriptName)

            ' The file is read back with its detected encoding, so the XML tab shows the text
            ' SaveToXml produced.
            Dim xmlreader As System.IO.StreamReader = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileReader(_TempScriptName, GlobalData.DetectEncoding(_TempScriptName))
            Dim Source As String = xmlreader.ReadToEnd()
            xmlreader.Close()

            Me.XMLEditor.Document.Text = Source

        Else
            If Not (e.OldTab Is Nothing) Then
                If e.OldTab.Text = "XML" Then
                    ' The dirty flag is captured first, because rebuilding the form below sets it
                    ' through AddField and the text box handlers.
                    Dim modifyFlag As Boolean = Me.SyntaxEditorMain.Document.Modified
                    Dim xmlWriter As System.IO.StreamWriter = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileWriter(_TempScriptName, False, GlobalData.DetectEncoding(_TempScriptName))
                    xmlWriter.Write(Me.XMLEditor.Document.Text)
                    xmlWriter.Close()
                    Dim snippet As CodeSnippet = Nothing
                    Try
                        ' Only the first snippet in the file is used; any exception from the load
                        ' leaves snippet as Nothing.
                        snippet = CodeSnippet.LoadFromXml(_TempScriptName, False)(0)
                    Catch ex As Exception
                        MsgBox("The XML is not a valid snippet, so its changes were not applied.", vbSystemModal)
                    End Try
                    If (Not (snippet Is Nothing)) Then
                        _snippet = snippet
                        Dim text As String = snippet.CodeText
                        Me.SyntaxEditorMain.Document.Text = text
                        _snippetTitle = snippet.Title
                        _snippetDescription = snippet.Description
                        _snippetAuthor = snippet.Author
                        _snippetShortcut = snippet.Shortcut
                        _codeLanguage = snippet.CodeLanguage

                        txtTitle.Text = _snippetTitle
                        txtDescription.Text = _snippetDescription
                        txtAuthor.Text = _snippetAuthor
                        txtShortcut.Text = _snippetShortcut
                        ComboBoxCodeLanguage.Text = _codeLanguage

                        For Each decl As CodeSnippetDeclaration In snippet.Declarations


                            Dim id As String = "$" & decl.ID & "$"
                            Dim def As String = decl.Default
                            Dim tooltip As String = decl.ToolTip

                            AddField(id, def, tooltip)

                        Next
                        ' Restoring the captured flag keeps a plain tab switch from marking the
                        ' snippet as changed.
                        Me.SyntaxEditorMain.Document.Modified = modifyFlag
                    End If

                End If
            End If


        End If


    End Sub

    ''' <summary>
    ''' Applies the XML editor's text to the form and fields, as leaving the XML tab does. A load
    ''' failure here is not caught and reaches the caller.
    ''' </summary>
    Sub SaveXMLtoSnippet()


        Dim modifyFlag As Boolean = Me.SyntaxEditorMain.Document.Modified
        Dim xmlWriter As System.IO.StreamWriter = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileWriter(_TempScriptName, False, GlobalData.DetectEncoding(_TempScriptName))
        xmlWriter.Write(Me.XMLEditor.Document.Text)
        xmlWriter.Close()
        Dim snippet As CodeSnippet = CodeSnippet.LoadFromXml(_TempScriptName, False)(0)
        If (Not (snippet Is Nothing)) Then
            _snippet = snippet
            Dim text As String = snippet.CodeText
            Me.SyntaxEditorMain.Document.Text = text
            _snippetTitle = snippet.Title
            _snippetDescription = snippet.Description
            _snippetAuthor = snippet.Author
            _snippetShortcut = snippet.Shortcut
            _codeLanguage = snippet.CodeLanguage

            txtTitle.Text = _snippetTitle
            txtDescription.Text = _snippetDescription
            txtAuthor.Text = _snippetAuthor
            txtShortcut.Text = _snippetShortcut
            ComboBoxCodeLanguage.Text = _codeLanguage

            For Each decl As CodeSnippetDeclaration In snippet.Declarations


                Dim id As String = "$" & decl.ID & "$"
                Dim def As String = decl.Default
                Dim tooltip As String = decl.ToolTip

                AddField(id, def, tooltip)

            Next
            ' Restores the flag captured before the rebuild, for the same reason as in the tab
            ' handler.
            Me.SyntaxEditorMain.Document.Modified = modifyFlag
        End If

    End Sub



    Private Sub EditorSnippets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' The main document's Modified flag is the control's only dirty flag, so any change in the XML
    ''' editor's modified state is reported through it.
    ''' </summary>
    Private Sub XMLEditor_DocumentModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XMLEditor.DocumentModifiedChanged
        Me.SyntaxEditorMain.Document.Modified = True

    End Sub

    ''' <summary>
    ''' These handlers also fire when a load fills the boxes, which is why the tab and XML load
    ''' paths restore the saved flag afterwards.
    ''' </summary>
    Private Sub Property_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged, txtDescription.TextChanged, txtAuthor.TextChanged, txtShortcut.TextChanged, ComboBoxCodeLanguage.TextChanged
        Me.SyntaxEditorMain.Document.Modified = True

    End Sub

    ''' <summary>
    ''' The Paste, Copy and Cut items all act on the main editor through the SyntaxEditorMain
    ''' helpers.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        SyntaxEditorMainPaste()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        SyntaxEditorMainCopy()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        SyntaxEditorMainCut()
    End Sub

    ''' <summary>
    ''' This handler sends the main editor's document to its Print method.
    ''' </summary>
    Private Sub RunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItem.Click
        SyntaxEditorMain.Print(True, True)
    End Sub

End Class
