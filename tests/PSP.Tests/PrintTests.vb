' Printing from the main window. The printer is CUPS's PDF printer (cups-pdf), the default printer
' .ci/run sets up: a printed job becomes a PDF file in PDF in the user's home folder.
<Collection("App")>
Public Class PrintTests
    Private ReadOnly _app As AppFixture
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal app As AppFixture)
        _app = app
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>Where cups-pdf writes the user's jobs: PDF in the home folder of the user's account.</summary>
    Private Shared Function PdfFolder() As String
        Dim account = File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = Environment.UserName)
        Return Path.Combine(account(5), "PDF")
    End Function

    Private Shared Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) Buttons(x)))
    End Function

    ' Job: print, print preview. Print Preview of a script longer than a page shows its two pages;
    ' Print, answered OK in the print dialog, prints both pages to the PDF printer.
    <Fact>
    Public Sub ScriptIsPreviewedAndPrintedOnTwoPages()
        Dim text As String = String.Join(vbLf, Enumerable.Range(1, 90).Select(Function(i) "Write-Output 'line " & i & " of the printed script'"))
        _app.OpenScript(Path.Combine(folder, "printed.ps1"), text)
        Try
            Dim pages As Integer = 0
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(_app.App.Button_PrintMenu_PrintPreview),
                                                             Sub(f)
                                                                 Dim preview = CType(f, PrintPreviewDialog).PrintPreviewControl
                                                                 preview.Rows = 1
                                                                 preview.Columns = 1
                                                                 preview.Refresh()
                                                                 ' The first page shown is the last there is.
                                                                 preview.StartPage = 99
                                                                 pages = preview.StartPage + 1
                                                                 f.Close()
                                                             End Sub))
            Assert.Equal(2, pages)

            Dim started As Date = Date.Now
            Dim pdfs = Function() If(Directory.Exists(PdfFolder()), New DirectoryInfo(PdfFolder()).GetFiles("*.pdf").Where(Function(p) p.LastWriteTime >= started.AddSeconds(-1)).ToArray, New FileInfo() {})
            _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(_app.App.Button_PrintMenu_Print),
                                                  Sub(f) Buttons(f).First(Function(b) b.Text = "OK").PerformClick()))
            Assert.True(AppFixture.Within(60, Function() pdfs().Any(Function(p) p.Length > 0 AndAlso File.ReadAllText(p.FullName).Contains("%%EOF"))), "no PDF was printed in " & PdfFolder())
            Assert.Contains("/Count 2", File.ReadAllText(pdfs().First().FullName))
        Finally
            _app.CloseScripts(folder)
        End Try
    End Sub
End Class
