Imports System.Reflection
Imports PSP.Components

' The XML and HTML editors opened in the main window: well-formedness and schema errors in the
' error list, the document outline, and a double-click on an error marking its line.
<Collection("App")>
Public Class XmlEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly editors As New List(Of UserControlEditorBase)
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each ed In editors
            fx.CloseEditor(ed)
        Next
        For Each f In {".xml", ".htm"}
            IO.File.Delete(file & f)
        Next
    End Sub

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        ' The main window points the editors at the XML folder when it loads (PSPlusApp_Load).
        PlusHost.main._xmlpath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "XML")
    End Sub

    ' Writes the text to the file with the extension and opens it in the main window.
    Private Function Opened(Of T As UserControlEditorBase)(ByVal ext As String, ByVal text As String) As T
        IO.File.WriteAllText(file & ext, text)
        Dim ed = fx.OpenEditor(Of T)(file & ext)
        editors.Add(ed)
        Return ed
    End Function

    ' Replaces the editor's text, as typing it does, and lets the editor check it.
    Private Sub SetText(ByVal ed As UserControlEditorBase, ByVal text As String)
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = text
                  Application.DoEvents()
              End Sub)
    End Sub

    Private Shared Function Rows(ByVal list As UserControlErrorList) As List(Of String)
        Return list.errorsListViewEX.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & ":" & i.SubItems(2).Text).ToList()
    End Function

    ' A tag left open is listed with its line; once the text is well formed the list is empty and
    ' the outline shows the elements.
    <Fact>
    Public Sub XmlErrorsAndOutlineFollowTheText()
        Dim ed = Opened(Of EditXML)(".xml", "<root>" & vbLf & "  <item>" & vbLf & "</root>" & vbLf)
        Dim errors = fx.Ui(Function() Rows(ed.UserControlErrorList1))
        Assert.Single(errors)
        Assert.StartsWith("3:", errors(0))

        SetText(ed, "<root>" & vbLf & "  <item/>" & vbLf & "  <group><item/></group>" & vbLf & "</root>" & vbLf)
        Assert.Empty(fx.Ui(Function() Rows(ed.UserControlErrorList1)))
        Dim outline = fx.Ui(Function() ed.xmlDocumentOutlineTreeView.Nodes)
        Assert.Equal("root", fx.Ui(Function() outline(0).Text))
        Assert.Equal({"item", "group"}, fx.Ui(Function() outline(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()))
        Assert.Equal("item", fx.Ui(Function() outline(0).Nodes(1).Nodes(0).Text))
    End Sub

    ' Choosing the XML Schema validates the open document against XMLSchema.xsd at once, without
    ' an edit; "none" takes the errors away at once.
    <Fact>
    Public Sub XmlValidatesAgainstTheChosenSchemaUntilNone()
        IO.File.WriteAllText(file & ".xml", "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & vbLf & "  <xs:nothing/>" & vbLf & "</xs:schema>" & vbLf)
        Dim ed = fx.OpenEditor(Of EditXML)(file & ".xml")
        Try
            Assert.Empty(fx.Ui(Function() Rows(ed.UserControlErrorList1)))
            fx.Click(ed.ButtonItem2)
            Assert.True(fx.Ui(Function() ed.ButtonItem2.Checked))
            Assert.Contains("schema", fx.Ui(Function() ed.xsdEditor.Document.Text))
            Dim errors = fx.Ui(Function() Rows(ed.UserControlErrorList1))
            Assert.Single(errors)
            Assert.StartsWith("2:", errors(0))

            fx.Click(ed.ButtonItem4)
            Assert.Empty(fx.Ui(Function() Rows(ed.UserControlErrorList1)))
        Finally
            fx.CloseEditor(ed)
        End Try
    End Sub

    ' Double-clicking an error marks the line it names, also on the first lines.
    <Fact>
    Public Sub ErrorDoubleClickMarksTheErrorLine()
        Dim ed = Opened(Of EditXML)(".xml", "<root>" & vbLf & "<a></b>" & vbLf & "</root>" & vbLf & "<!-- end -->" & vbLf)
        Dim lv = ed.UserControlErrorList1.errorsListViewEX
        Assert.Equal("2", fx.Ui(Function() lv.Items(0).Text))
        fx.Ui(Sub()
                  Dim r = lv.Items(0).Bounds
                  GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lv, {New MouseEventArgs(MouseButtons.Left, 2, r.X + 2, r.Y + r.Height \ 2, 0)})
                  Application.DoEvents()
              End Sub)
        Dim layer = fx.Ui(Function() ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement"))
        Assert.Equal(1, fx.Ui(Function() ed.SyntaxEditorMain.Document.OffsetToPosition(layer(0).TextRange.StartOffset).Line))
    End Sub

    ' A malformed page opened in the main window shows its error list with the error's line.
    <Fact>
    Public Sub MalformedPageListsItsErrors()
        IO.File.WriteAllText(file & ".htm", "<html>" & vbLf & "<body>" & vbLf & "<p>x</p>" & vbLf & "</bodyy>" & vbLf & "</html>" & vbLf)
        Dim ed = fx.OpenEditor(Of EditHTM)(file & ".htm")
        Try
            Assert.True(fx.Ui(Function() ed.BarStatus.Visible))
            Dim errors = fx.Ui(Function() Rows(ed.UserControlErrorList1))
            Assert.Single(errors)
            Assert.StartsWith("4:", errors(0))
        Finally
            fx.CloseEditor(ed)
        End Try
    End Sub

    ' The HTML editor validates against XHTML.xsd from the start and outlines the page.
    <Fact>
    Public Sub HtmlIsCheckedAgainstXhtmlAndOutlined()
        Dim page = "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbLf & "<head><title>t</title></head>" & vbLf & "<body><p>x</p></body>" & vbLf & "</html>" & vbLf
        Dim ed = Opened(Of EditHTM)(".htm", page)
        Assert.True(fx.Ui(Function() ed.ButtonItem7.Checked))
        Assert.Empty(fx.Ui(Function() Rows(ed.UserControlErrorList1)))
        Assert.Equal("html", fx.Ui(Function() ed.xmlDocumentOutlineTreeView.Nodes(0).Text))
        Assert.Equal({"head", "body"}, fx.Ui(Function() ed.xmlDocumentOutlineTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()))

        SetText(ed, page.Replace("<p>x</p>", "<blink>x</blink>"))
        Dim errors = fx.Ui(Function() Rows(ed.UserControlErrorList1))
        Assert.Single(errors)
        Assert.StartsWith("3:", errors(0))
    End Sub

    ' Choosing the Preview tab the first time hands the page to the browser, which has no
    ' document yet.
    <Fact>
    Public Sub PreviewTabIsChosenBeforeTheBrowserHasADocument()
        Dim ed = Opened(Of EditHTM)(".htm", "<html><body><p>x</p></body></html>")
        fx.Ui(Sub() ed.TabControl.SelectedTabIndex = 1)
        Assert.Equal(1, fx.Ui(Function() ed.TabControl.SelectedTabIndex))
    End Sub
End Class
