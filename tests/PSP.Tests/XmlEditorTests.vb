Imports System.Reflection
Imports PSP.Components

' The XML and HTML editors: well-formedness and schema errors in the error list, the document
' outline, and a double-click on an error marking its line. The editors stand alone; the class
' runs in the App collection only because marking a line is skipped once the program exits.
<Collection("App")>
Public Class XmlEditorTests
    Implements IDisposable

    Private ReadOnly forms As New List(Of Form)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In forms
            f.Dispose()
        Next
    End Sub

    Public Sub New()
        ' The main window points the editors at the XML folder when it loads (PSPlusApp_Load).
        PlusHost.main._xmlpath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "XML")
    End Sub

    Private Function Shown(Of T As UserControlEditorBase)(ByVal ed As T, ByVal text As String) As T
        Dim f As New Form With {.Width = 900, .Height = 700}
        ed.Dock = DockStyle.Fill
        f.Controls.Add(ed)
        forms.Add(f)
        f.Show()
        ed.SyntaxEditorMain.Document.Text = text
        Application.DoEvents()
        Return ed
    End Function

    Private Shared Sub Handler(ByVal o As Object, ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {Nothing, If(e, EventArgs.Empty)})
    End Sub

    Private Shared Function Rows(ByVal list As UserControlErrorList) As List(Of String)
        Return list.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & ":" & i.SubItems(2).Text).ToList()
    End Function

    ' A tag left open is listed with its line; once the text is well formed the list is empty and
    ' the outline shows the elements.
    <Fact>
    Public Sub XmlErrorsAndOutlineFollowTheText()
        Dim ed = Shown(New EditXML(Nothing), "<root>" & vbLf & "  <item>" & vbLf & "</root>" & vbLf)
        Dim errors = Rows(ed.UserControlErrorList1)
        Assert.Single(errors)
        Assert.StartsWith("3:", errors(0))

        ed.SyntaxEditorMain.Document.Text = "<root>" & vbLf & "  <item/>" & vbLf & "  <group><item/></group>" & vbLf & "</root>" & vbLf
        Application.DoEvents()
        Assert.Empty(Rows(ed.UserControlErrorList1))
        Dim outline = ed.xmlDocumentOutlineTreeView.Nodes
        Assert.Equal("root", outline(0).Text)
        Assert.Equal({"item", "group"}, outline(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal("item", outline(0).Nodes(1).Nodes(0).Text)
    End Sub

    ' The XML Schema choice validates the document against XMLSchema.xsd; "none" stops it.
    <Fact>
    Public Sub XmlValidatesAgainstTheChosenSchemaUntilNone()
        Dim doc = "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & vbLf & "  <xs:nothing/>" & vbLf & "</xs:schema>" & vbLf
        Dim ed = Shown(New EditXML(Nothing), doc)
        Assert.Empty(Rows(ed.UserControlErrorList1))
        Handler(ed, "ButtonItem2_Click")
        Assert.True(ed.ButtonItem2.Checked)
        Assert.Contains("schema", ed.xsdEditor.Document.Text)
        ed.SyntaxEditorMain.Document.Text = doc
        Application.DoEvents()
        Dim errors = Rows(ed.UserControlErrorList1)
        Assert.Single(errors)
        Assert.StartsWith("2:", errors(0))

        Handler(ed, "ButtonItem4_Click")
        ed.SyntaxEditorMain.Document.Text = doc
        Application.DoEvents()
        Assert.Empty(Rows(ed.UserControlErrorList1))
    End Sub

    ' Double-clicking an error marks the line it names, also on the first lines.
    <Fact>
    Public Sub ErrorDoubleClickMarksTheErrorLine()
        Dim ed = Shown(New EditXML(Nothing), "<root>" & vbLf & "<a></b>" & vbLf & "</root>" & vbLf & "<!-- end -->" & vbLf)
        Dim lv = ed.UserControlErrorList1.errorsListViewEX
        Assert.Equal("2", lv.Items(0).Text)
        Dim r = lv.Items(0).Bounds
        Handler(ed, "UserControlErrorList1_ErrorDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, r.X + 2, r.Y + r.Height \ 2, 0))
        Application.DoEvents()
        Dim layer = ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement")
        Assert.Equal(1, ed.SyntaxEditorMain.Document.OffsetToPosition(layer(0).TextRange.StartOffset).Line)
    End Sub

    ' The HTML editor validates against XHTML.xsd from the start and outlines the page.
    <Fact>
    Public Sub HtmlIsCheckedAgainstXhtmlAndOutlined()
        Dim page = "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf & "<head><title>t</title></head>" & vbLf & "<body><p>x</p></body>" & vbLf & "</html>" & vbLf
        Dim ed = Shown(New EditHTM(Nothing), page)
        Assert.True(ed.ButtonItem7.Checked)
        Assert.Empty(Rows(ed.UserControlErrorList1))
        Assert.Equal("html", ed.xmlDocumentOutlineTreeView.Nodes(0).Text)
        Assert.Equal({"head", "body"}, ed.xmlDocumentOutlineTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())

        ed.SyntaxEditorMain.Document.Text = page.Replace("<p>x</p>", "<blink>x</blink>")
        Application.DoEvents()
        Dim errors = Rows(ed.UserControlErrorList1)
        Assert.Single(errors)
        Assert.StartsWith("3:", errors(0))
    End Sub
End Class
