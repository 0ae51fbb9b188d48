' Stand-in for the ActiproSoftware editor library: code snippets (.snippet files), folders and activation.
Imports System.IO
Imports System.Xml

Namespace ActiproSoftware.SyntaxEditor

    Public MustInherit Class CodeSnippetDeclaration
        Protected Sub New(ByVal id As String, ByVal toolTip As String, ByVal [default] As String)
            Me.ID = id
            Me.ToolTip = toolTip
            Me.Default = [default]
        End Sub

        Public Property ID As String
        Public Property ToolTip As String
        Public Property [Default] As String
        Public Property Editable As Boolean = True
    End Class

    Public Class CodeSnippetLiteral
        Inherits CodeSnippetDeclaration

        Public Sub New(ByVal id As String, ByVal [default] As String, ByVal toolTip As String)
            MyBase.New(id, toolTip, [default])
        End Sub
    End Class

    Public Class CodeSnippetObject
        Inherits CodeSnippetDeclaration

        Public Sub New(ByVal id As String, ByVal toolTip As String, ByVal [default] As String, ByVal type As String)
            MyBase.New(id, toolTip, [default])
            Me.Type = type
        End Sub

        Public Property Type As String
    End Class

    ''' <summary>One snippet of a .snippet file (the Visual Studio code snippet format).</summary>
    Public Class CodeSnippet
        Private Const NS As String = "http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet"
        Private _declarations As New List(Of CodeSnippetDeclaration)

        Public Sub New()
        End Sub

        Public Sub New(ByVal title As String, ByVal codeLanguage As String, ByVal codeText As String)
            Me.Title = title
            Me.CodeLanguage = codeLanguage
            Me.CodeText = codeText
        End Sub

        Public Property Title As String = ""
        Public Property Shortcut As String = ""
        Public Property Description As String = ""
        Public Property Author As String = ""
        Public Property CodeLanguage As String = ""
        Public Property CodeKind As String
        Public Property CodeText As String = ""
        Public Property SnippetTypes As CodeSnippetTypes = CodeSnippetTypes.Expansion
        Public Property Filename As String

        Public ReadOnly Property Declarations() As List(Of CodeSnippetDeclaration)
            Get
                Return _declarations
            End Get
        End Property

        Public Shared Function LoadFromXml(ByVal path As String, ByVal secure As Boolean) As CodeSnippet()
            Dim xml As New XmlDocument()
            xml.Load(path)
            Dim list As CodeSnippet() = LoadFromXml(xml)
            For Each s As CodeSnippet In list
                s.Filename = path
            Next
            Return list
        End Function

        Public Shared Function LoadFromXml(ByVal stream As Stream, ByVal secure As Boolean) As CodeSnippet()
            Dim xml As New XmlDocument()
            xml.Load(stream)
            Return LoadFromXml(xml)
        End Function

        Private Shared Function Child(ByVal parent As XmlNode, ByVal name As String) As XmlElement
            If parent Is Nothing Then Return Nothing
            For Each n As XmlNode In parent.ChildNodes
                If TypeOf n Is XmlElement AndAlso n.LocalName = name Then Return CType(n, XmlElement)
            Next
            Return Nothing
        End Function

        Private Shared Function ChildText(ByVal parent As XmlNode, ByVal name As String) As String
            Dim e As XmlElement = Child(parent, name)
            If e Is Nothing Then Return ""
            Return e.InnerText
        End Function

        Private Shared Function LoadFromXml(ByVal xml As XmlDocument) As CodeSnippet()
            Dim result As New List(Of CodeSnippet)
            For Each node As XmlNode In xml.GetElementsByTagName("CodeSnippet", NS).Cast(Of XmlNode)().Concat(xml.GetElementsByTagName("CodeSnippet").Cast(Of XmlNode)()).Distinct()
                Dim header As XmlElement = Child(node, "Header")
                Dim body As XmlElement = Child(node, "Snippet")
                If body Is Nothing Then Continue For
                Dim s As New CodeSnippet()
                s.Title = ChildText(header, "Title")
                s.Shortcut = ChildText(header, "Shortcut")
                s.Description = ChildText(header, "Description")
                s.Author = ChildText(header, "Author")
                Dim types As XmlElement = Child(header, "SnippetTypes")
                If types IsNot Nothing Then
                    s.SnippetTypes = CodeSnippetTypes.None
                    For Each t As XmlNode In types.ChildNodes
                        Dim v As CodeSnippetTypes
                        If [Enum].TryParse(t.InnerText.Trim(), True, v) Then s.SnippetTypes = s.SnippetTypes Or v
                    Next
                End If
                Dim decls As XmlElement = Child(body, "Declarations")
                If decls IsNot Nothing Then
                    For Each d As XmlNode In decls.ChildNodes
                        If Not TypeOf d Is XmlElement Then Continue For
                        Dim decl As CodeSnippetDeclaration
                        If d.LocalName = "Object" Then
                            decl = New CodeSnippetObject(ChildText(d, "ID"), ChildText(d, "ToolTip"), ChildText(d, "Default"), ChildText(d, "Type"))
                        Else
                            decl = New CodeSnippetLiteral(ChildText(d, "ID"), ChildText(d, "Default"), ChildText(d, "ToolTip"))
                        End If
                        Dim ed As String = CType(d, XmlElement).GetAttribute("Editable")
                        If ed <> "" Then decl.Editable = String.Equals(ed, "true", StringComparison.OrdinalIgnoreCase)
                        s.Declarations.Add(decl)
                    Next
                End If
                Dim code As XmlElement = Child(body, "Code")
                If code IsNot Nothing Then
                    s.CodeLanguage = code.GetAttribute("Language")
                    If code.HasAttribute("Kind") Then s.CodeKind = code.GetAttribute("Kind")
                    s.CodeText = code.InnerText
                End If
                result.Add(s)
            Next
            Return result.ToArray()
        End Function

        Public Sub SaveToXml(ByVal path As String)
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            Using w As XmlWriter = XmlWriter.Create(path, settings)
                w.WriteStartDocument()
                w.WriteStartElement("CodeSnippets", NS)
                w.WriteStartElement("CodeSnippet", NS)
                w.WriteAttributeString("Format", "1.0.0")
                w.WriteStartElement("Header", NS)
                w.WriteElementString("Title", NS, Title)
                w.WriteElementString("Shortcut", NS, Shortcut)
                w.WriteElementString("Description", NS, Description)
                w.WriteElementString("Author", NS, Author)
                w.WriteStartElement("SnippetTypes", NS)
                For Each t As CodeSnippetTypes In New CodeSnippetTypes() {CodeSnippetTypes.Expansion, CodeSnippetTypes.SurroundsWith, CodeSnippetTypes.Refactoring}
                    If (SnippetTypes And t) = t Then w.WriteElementString("SnippetType", NS, t.ToString())
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteStartElement("Snippet", NS)
                w.WriteStartElement("Declarations", NS)
                For Each d As CodeSnippetDeclaration In _declarations
                    w.WriteStartElement(If(TypeOf d Is CodeSnippetObject, "Object", "Literal"), NS)
                    w.WriteAttributeString("Editable", If(d.Editable, "true", "false"))
                    w.WriteElementString("ID", NS, d.ID)
                    w.WriteElementString("ToolTip", NS, If(d.ToolTip, ""))
                    w.WriteElementString("Default", NS, If(d.Default, ""))
                    If TypeOf d Is CodeSnippetObject Then w.WriteElementString("Type", NS, CType(d, CodeSnippetObject).Type)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("Code", NS)
                w.WriteAttributeString("Language", CodeLanguage)
                If CodeKind IsNot Nothing Then w.WriteAttributeString("Kind", CodeKind)
                w.WriteCData(CodeText)
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        Public Overrides Function ToString() As String
            Return Title
        End Function
    End Class

    ''' <summary>The snippets of a folder on disk and its subfolders.</summary>
    Public Class CodeSnippetFolder
        Private _name As String
        Private _snippets As New List(Of CodeSnippet)
        Private _folders As New List(Of CodeSnippetFolder)

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        ''' <summary>Loads every .snippet file below the path; unreadable files are skipped.</summary>
        Public Sub New(ByVal name As String, ByVal path As String)
            Me.New(name)
            _path = path
            Load()
        End Sub

        Private _path As String
        Private _merged As New List(Of CodeSnippetFolder)

        Private Sub Load()
            Dim path As String = _path
            If String.IsNullOrEmpty(path) OrElse Not Directory.Exists(path) Then Return
            For Each f As String In Directory.GetFiles(path, "*.snippet")
                Try
                    _snippets.AddRange(CodeSnippet.LoadFromXml(f, False))
                Catch ex As Exception
                    Trace.WriteLine("Snippet not loaded: " & f & ": " & ex.Message)
                End Try
            Next
            For Each d As String IN Directory.GetDirectories(path)
                _folders.Add(New CodeSnippetFolder(IO.Path.GetFileName(d), d))
            Next
        End Sub

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public ReadOnly Property CodeSnippets() As List(Of CodeSnippet)
            Get
                Return _snippets
            End Get
        End Property

        Public ReadOnly Property ChildFolders() As List(Of CodeSnippetFolder)
            Get
                Return _folders
            End Get
        End Property

        ''' <summary>Adds the snippets and folders of the other folder; same-named folders merge.</summary>
        Public Sub Merge(ByVal folder As CodeSnippetFolder, ByVal replace As Boolean)
            If Not _merged.Contains(folder) Then _merged.Add(folder)
            MergeContent(folder, replace)
        End Sub

        Private Sub MergeContent(ByVal folder As CodeSnippetFolder, ByVal replace As Boolean)
            For Each s As CodeSnippet In folder.CodeSnippets
                Dim existing As CodeSnippet = _snippets.FirstOrDefault(Function(x) x.Title = s.Title)
                If existing Is Nothing Then
                    _snippets.Add(s)
                ElseIf replace Then
                    _snippets(_snippets.IndexOf(existing)) = s
                End If
            Next
            For Each f As CodeSnippetFolder In folder.ChildFolders
                Dim existing As CodeSnippetFolder = _folders.FirstOrDefault(Function(x) String.Equals(x.Name, f.Name, StringComparison.OrdinalIgnoreCase))
                If existing Is Nothing Then
                    _folders.Add(f)
                Else
                    existing.MergeContent(f, replace)
                End If
            Next
        End Sub

        ''' <summary>Reads the folders from disk again (this one and those merged into it).</summary>
        Public Sub Refresh()
            _snippets.Clear()
            _folders.Clear()
            Load()
            For Each f As CodeSnippetFolder In _merged
                f.Refresh()
                MergeContent(f, False)
            Next
        End Sub

        Friend Function AllSnippets() As List(Of CodeSnippet)
            Dim list As New List(Of CodeSnippet)(_snippets)
            For Each f As CodeSnippetFolder In _folders
                list.AddRange(f.AllSnippets())
            Next
            Return list
        End Function

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class CodeSnippetEventArgs
        Inherits EventArgs

        Private _snippet As CodeSnippet

        Public Sub New(ByVal snippet As CodeSnippet)
            _snippet = snippet
        End Sub

        Public ReadOnly Property CodeSnippet() As CodeSnippet
            Get
                Return _snippet
            End Get
        End Property

        ''' <summary>The code the snippet inserts.</summary>
        Public ReadOnly Property CodeText() As String
            Get
                Return If(_snippet Is Nothing, "", _snippet.CodeText)
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Class CodeSnippetFieldEventArgs
        Inherits EventArgs

        Private _declaration As CodeSnippetDeclaration
        Private _range As TextRange

        Public Sub New(ByVal declaration As CodeSnippetDeclaration, ByVal range As TextRange)
            _declaration = declaration
            _range = range
        End Sub

        Public ReadOnly Property Declaration() As CodeSnippetDeclaration
            Get
                Return _declaration
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return _range
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Inserts snippets into an editor. Fields ($id$ markers) become marked ranges; Tab moves
    ''' to the next field, Enter or Escape ends the snippet.
    ''' </summary>
    Public Class IntelliPromptCodeSnippets
        Private _editor As SyntaxEditor
        Private _active As CodeSnippet
        Private _fields As New List(Of KeyValuePair(Of CodeSnippetDeclaration, SpanIndicator))
        Private _fieldIndex As Integer
        Private Const LayerKey As String = "CodeSnippetFields"

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
        End Sub

        Public Property AutoIndentSnippetCode As Boolean = True

        Public ReadOnly Property IsActive() As Boolean
            Get
                Return _active IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property ActiveCodeSnippet() As CodeSnippet
            Get
                Return _active
            End Get
        End Property

        Public Sub Activate(ByVal snippet As CodeSnippet)
            Activate(snippet, _editor.Caret.Offset, 0)
        End Sub

        ''' <summary>Inserts the snippet in place of the range, then selects its first field.</summary>
        Public Sub Activate(ByVal snippet As CodeSnippet, ByVal offset As Integer, ByVal replaceLength As Integer)
            If snippet Is Nothing Then Return
            Cancel()
            Dim args As New CodeSnippetEventArgs(snippet)
            _editor.OnCodeSnippetActivating(args)
            If args.Cancel Then Return

            Dim code As String = Document.Normalize(snippet.CodeText)
            Dim selected As String = _editor.SelectedView.SelectedText
            If AutoIndentSnippetCode Then
                Dim line As DocumentLine = _editor.Document.Lines(_editor.Document.OffsetToPosition(offset).Line)
                Dim indent As String = line.Text.Substring(0, line.Text.Length - line.Text.TrimStart().Length)
                code = code.Replace(vbLf, vbLf & indent)
            End If
            ' Build the text and remember where each field lands.
            Dim sb As New System.Text.StringBuilder()
            Dim fieldRanges As New List(Of KeyValuePair(Of CodeSnippetDeclaration, TextRange))
            Dim caretAt As Integer = -1
            Dim i As Integer = 0
            While i < code.Length
                Dim c As Char = code.Chars(i)
                If c = "$"c Then
                    Dim close As Integer = code.IndexOf("$"c, i + 1)
                    If close > i Then
                        Dim id As String = code.Substring(i + 1, close - i - 1)
                        Dim decl As CodeSnippetDeclaration = snippet.Declarations.FirstOrDefault(Function(d) d.ID = id)
                        If id = "" Then
                            sb.Append("$")
                        ElseIf id = "end" Then
                            caretAt = sb.Length
                        ElseIf id = "selected" Then
                            sb.Append(selected)
                        ElseIf decl IsNot Nothing Then
                            Dim start As Integer = sb.Length
                            sb.Append(If(decl.Default, ""))
                            If decl.Editable Then fieldRanges.Add(New KeyValuePair(Of CodeSnippetDeclaration, TextRange)(decl, New TextRange(offset + start, offset + sb.Length)))
                        Else
                            sb.Append(code.Substring(i, close - i + 1))
                        End If
                        i = close + 1
                        Continue While
                    End If
                End If
                sb.Append(c)
                i += 1
            End While
            _editor.Document.ReplaceText(DocumentModificationType.InsertTextSnippet, New TextRange(offset, offset + replaceLength), sb.ToString())

            If fieldRanges.Count = 0 Then
                _editor.Caret.Offset = offset + If(caretAt >= 0, caretAt, sb.Length)
                _editor.OnCodeSnippetDeactivated(New CodeSnippetEventArgs(snippet))
                Return
            End If
            _active = snippet
            Dim layer As SpanIndicatorLayer = _editor.Document.SpanIndicatorLayers(LayerKey)
            If layer Is Nothing Then
                layer = New SpanIndicatorLayer(LayerKey, 1000)
                _editor.Document.SpanIndicatorLayers.Add(layer)
            End If
            _fields.Clear()
            For Each f As KeyValuePair(Of CodeSnippetDeclaration, TextRange) In fieldRanges
                Dim ind As New ColorSpanIndicator("CodeSnippetField", Color.Empty, Color.FromArgb(220, 235, 255))
                layer.Add(ind, f.Value)
                _fields.Add(New KeyValuePair(Of CodeSnippetDeclaration, SpanIndicator)(f.Key, ind))
            Next
            _fieldIndex = -1
            MoveToNextField()
        End Sub

        ''' <summary>Selects the next field (wrapping).</summary>
        Friend Sub MoveToNextField()
            If _fields.Count = 0 Then Return
            _fieldIndex = (_fieldIndex + 1) Mod _fields.Count
            Dim f As KeyValuePair(Of CodeSnippetDeclaration, SpanIndicator) = _fields(_fieldIndex)
            _editor.SelectedView.Selection.SelectRange(f.Value.TextRange.StartOffset, f.Value.TextRange.Length)
            _editor.OnCodeSnippetFieldActivated(New CodeSnippetFieldEventArgs(f.Key, f.Value.TextRange))
        End Sub

        ''' <summary>Ends the active snippet, keeping its text.</summary>
        Public Sub Cancel()
            If _active Is Nothing Then Return
            Dim s As CodeSnippet = _active
            _active = Nothing
            Dim layer As SpanIndicatorLayer = _editor.Document.SpanIndicatorLayers(LayerKey)
            If layer IsNot Nothing Then layer.Clear()
            _fields.Clear()
            _editor.Invalidate()
            _editor.OnCodeSnippetDeactivated(New CodeSnippetEventArgs(s))
        End Sub

        ''' <summary>
        ''' When the word before the caret is the shortcut of a snippet in the folder, inserts that
        ''' snippet in its place and returns True.
        ''' </summary>
        Public Function CheckForCodeSnippetShortcut(ByVal folder As CodeSnippetFolder) As Boolean
            If folder Is Nothing Then Return False
            Dim caret As Integer = _editor.Caret.Offset
            Dim text As String = _editor.Document.Text
            Dim s As Integer = caret
            While s > 0 AndAlso Not Char.IsWhiteSpace(text.Chars(s - 1))
                s -= 1
            End While
            Dim word As String = text.Substring(s, caret - s)
            If word.Length = 0 Then Return False
            Dim snippet As CodeSnippet = folder.AllSnippets().FirstOrDefault(Function(x) Not String.IsNullOrEmpty(x.Shortcut) AndAlso String.Equals(x.Shortcut, word, StringComparison.OrdinalIgnoreCase))
            If snippet Is Nothing Then Return False
            Activate(snippet, s, caret - s)
            Return True
        End Function

        Public Property Folder As CodeSnippetFolder

        ''' <summary>Shows a menu of the snippets of Folder at the caret; choosing one inserts it.</summary>
        Public Function ShowInsertSnippetPopup(ByVal labelText As String, ByVal types As CodeSnippetTypes) As Boolean
            Return ShowInsertSnippetPopup(_editor.Caret.Offset, labelText, Folder, types)
        End Function

        Public Function ShowInsertSnippetPopup(ByVal offset As Integer, ByVal labelText As String, ByVal folder As CodeSnippetFolder, ByVal types As CodeSnippetTypes) As Boolean
            If folder Is Nothing Then Return False
            Dim menu As New ContextMenuStrip()
            If Not String.IsNullOrEmpty(labelText) Then
                menu.Items.Add(New ToolStripLabel(labelText))
                menu.Items.Add(New ToolStripSeparator())
            End If
            AddFolderItems(menu.Items, folder, offset, types)
            If menu.Items.Count = 0 Then Return False
            Dim pt As Point = _editor.PointToClient(_editor.GetCaretScreenPoint(offset))
            menu.Show(_editor, New Point(pt.X, pt.Y + _editor.LineHeight))
            Return True
        End Function

        Private Sub AddFolderItems(ByVal items As ToolStripItemCollection, ByVal folder As CodeSnippetFolder, ByVal offset As Integer, ByVal types As CodeSnippetTypes)
            For Each f As CodeSnippetFolder In folder.ChildFolders
                Dim sub1 As New ToolStripMenuItem(f.Name)
                AddFolderItems(sub1.DropDownItems, f, offset, types)
                If sub1.DropDownItems.Count > 0 Then items.Add(sub1)
            Next
            For Each s As CodeSnippet In folder.CodeSnippets
                If types <> CodeSnippetTypes.None AndAlso (s.SnippetTypes And types) = 0 Then Continue For
                Dim snippet As CodeSnippet = s
                Dim item As New ToolStripMenuItem(s.Title)
                item.ToolTipText = s.Description
                AddHandler item.Click, Sub() Activate(snippet, offset, 0)
                items.Add(item)
            Next
        End Sub
    End Class

End Namespace
