Imports System.Reflection
Imports System.Threading

' The VBScript editor in the main window: run through cscript in the console (there is no
' cscript here, so the console reports it), moniker parsing and variable tracking for
' completion (no COM here), comments and breakpoints.
<Collection("App")>
Public Class VBScriptEditorTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly ed As VBSEditorControl

    ' Each test gets a new, unsaved .vbs document, as File > New > VBScript makes it.
    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        ed = fx.NewEditor(Of VBSEditorControl)(fx.App.ButtonItemNewVBSMain)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.CloseEditor(ed)
    End Sub

    ' True once the console shows text and, after it, its prompt again (so the next test types
    ' into a console that is waiting for input).
    Private Function ConsoleShows(ByVal text As String) As Boolean
        Dim until As Date = Date.Now.AddSeconds(30)
        While Date.Now < until
            ' The console wraps long lines at its width: its rows are read as one text.
            Dim all As String = fx.Ui(Function() fx.ConsoleText).Replace(vbCrLf, "")
            Dim i As Integer = all.LastIndexOf(text)
            If i >= 0 AndAlso all.IndexOf("PS ", i + text.Length) > 0 AndAlso PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then Return True
            Thread.Sleep(200)
        End While
        Return False
    End Function

    ' Run writes the script to its temp .vbs file and has the console start cscript on it with
    ' the arguments.
    <Fact>
    Public Sub RunSendsCscriptWithTheScriptAndArguments()
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = "WScript.Echo ""hi""" & vbLf)
        Dim t As New Timer(Sub() fx.Ui(Sub()
                                           For Each f In Application.OpenForms.OfType(Of FormInputBox).ToList()
                                               f.TextBoxInput.Text = "/x 1"
                                               f.DialogResult = DialogResult.OK
                                           Next
                                       End Sub), Nothing, 300, 300)
        fx.Click(ed.ButtonArgumentsNew)
        t.Dispose()
        fx.Click(ed.ButtonItem3)
        Dim temp As String = ed._mytempname
        Assert.EndsWith(".vbs", temp)
        Assert.Equal("WScript.Echo ""hi""" & vbCrLf, File.ReadAllText(temp))
        Assert.True(ConsoleShows("cscript.exe '" & temp & "' /x 1"))
        Assert.True(ConsoleShows("'cscript.exe' is not recognized"))
    End Sub

    ' Run up to the caret with the caret at the start of the script runs nothing.
    <Fact>
    Public Sub RunToCaretAtTheStartRunsNothing()
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "WScript.Echo ""hi""" & vbLf
                  ed.SyntaxEditorMain.Caret.Offset = 0
                  ed.Cmd_RunScript(UserControlEditorBase.run_options.normal, UserControlEditorBase.run_range.toPosition)
              End Sub)
        Assert.DoesNotContain("WScript", File.ReadAllText(ed._mytempname))
    End Sub

    ' Format in the main window indents the lines of If blocks by one level per block; End If
    ' stands at the level of its If.
    <Fact>
    Public Sub FormatIndentsIfBlocks()
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = "If x > 1 Then" & vbLf & "y = 2" & vbLf & "  If y Then" & vbLf & "z = 1" & vbLf & "End If" & vbLf & "End If" & vbLf)
        Assert.True(fx.Ui(Function() fx.App.ButtonItemFormat.Enabled))
        fx.Click(fx.App.ButtonItemFormat)
        Dim levels = fx.Ui(Function() Enumerable.Range(0, 6).Select(Function(i) ed.SyntaxEditorMain.Document.Lines(i).IndentAmount \ ed.SyntaxEditorMain.Document.TabSize).ToArray())
        Assert.Equal({0, 1, 1, 2, 1, 0}, levels)
        Assert.Equal("z = 1", fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(3).Text.Trim()))
    End Sub

    ' GetObject monikers are split into server, namespace, class and key (WMI), server and path
    ' (LDAP) and path and class (WinNT); WQL gives the queried class. Bad ones carry an error.
    <Fact>
    Public Sub MonikersAreParsedForCompletion()
        Dim w = ed.ParseWMI("winmgmts:")
        Assert.Equal({".", "root\CIMV2", ""}, {w.Server, w.WMINamespace, w.WMIClass})
        w = ed.ParseWMI("winmgmts:Win32_Service.Name='x'")
        Assert.Equal({"root\CIMV2", "Win32_Service", "Name='x'"}, {w.WMINamespace, w.WMIClass, w.Key})
        w = ed.ParseWMI("winmgmts:{impersonationLevel=impersonate}!//srv/root/default:StdRegProv")
        Assert.Equal({"{impersonationLevel=impersonate}", "srv", "root\default", "StdRegProv"}, {w.Attributes, w.Server, w.WMINamespace, w.WMIClass})
        Assert.Equal("srv", ed.ParseWMI("winmgmts:\\srv\root\cimv2").Server)
        Assert.Equal(PSP.Components.EditorVBS.cWMIInfo.errorcodes.attributes_incomplete, ed.ParseWMI("winmgmts:impersonationLevel=impersonate!\\.").ErrorCode)

        Dim l = ed.ParseLDAP("LDAP://dc1/cn=Users,dc=example,dc=com")
        Assert.Equal({"dc1", "cn=Users,dc=example,dc=com", "container"}, {l.Server, l.ADsPath, l.ADSIClass})
        Assert.Equal("dc=example,dc=com", ed.ParseLDAP("LDAP://dc=example,dc=com").ADsPath)
        Assert.Equal("namespace", ed.ParseLDAP("LDAP:").ADSIClass)
        Assert.Equal(PSP.Components.EditorVBS.cLDAPInfo.errorcodes.url_wrong_prefix, ed.ParseLDAP("GC://dc1").ErrorCode)

        Dim n = ed.ParseWinNT("WinNT://WORKGROUP/pc1/bob,user")
        Assert.Equal({"WORKGROUP/pc1/bob", "user"}, {n.URL, n.ADSIClass})
        Assert.Equal("container", ed.ParseWinNT("WinNT://WORKGROUP").ADSIClass)
        Assert.Equal(PSP.Components.EditorVBS.cWinNTInfo.errorcodes.moniker_case_wrong, ed.ParseWinNT("winnt://x").ErrorCode)

        Assert.Equal("Win32_Service", ed.ParseWQL("SELECT Name FROM Win32_Service WHERE State='Running'").WMIClass)
        Assert.Equal(PSP.Components.EditorVBS.cWQLInfo.EnumErrors.NoFrom, ed.ParseWQL("select * form x").ErrorCode)
        Assert.Equal(PSP.Components.EditorVBS.cWQLInfo.EnumErrors.NoSelect, ed.ParseWQL("delete from x").ErrorCode)
    End Sub

    ' Comment puts "' " before the line; uncomment takes it away. A breakpoint toggles on a
    ' line with text, never on an empty one.
    <Fact>
    Public Sub CommentLinesAndToggleBreakpoints()
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Document.Text = "x = 1" & vbLf & vbLf & "y = 2" & vbLf
                  ed.SyntaxEditorMain.Caret.Offset = 0
              End Sub)
        fx.Click(ed.ButtonItem14)
        Assert.Equal("' x = 1" & vbLf & vbLf & "y = 2" & vbLf, ed.SyntaxEditorMain.Document.Text)
        fx.Click(ed.ButtonItem20)
        Assert.Equal("x = 1" & vbLf & vbLf & "y = 2" & vbLf, ed.SyntaxEditorMain.Document.Text)

        Dim marked = Function(line As Integer) fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(line).SpanIndicators.Contains("Breakpoint"))
        Dim toggle = GetType(VBSEditorControl).GetMethod("ToggleBreakpoint", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Integer)}, Nothing)
        fx.Ui(Sub() toggle.Invoke(ed, {2}))
        Assert.True(marked(2))
        fx.Ui(Sub() toggle.Invoke(ed, {1}))
        Assert.False(marked(1))
        fx.Ui(Sub() toggle.Invoke(ed, {2}))
        Assert.False(marked(2))
    End Sub

    ' Variable tracking: when the caret leaves an edited line the script's declared variables and
    ' routines are collected, and their later uses are shown as variables and routines.
    <Fact>
    Public Sub DeclaredVariablesAndRoutinesAreTracked()
        Dim text = "Dim total, count" & vbLf & "Sub Report()" & vbLf & "End Sub" & vbLf & "count = total + other" & vbLf & "Report" & vbLf
        Dim keyOfLast = Function(word As String) fx.Ui(Function()
                                                           Dim tokens = ed.SyntaxEditorMain.Document.Tokens
                                                           Return tokens(tokens.IndexOf(text.LastIndexOf(word))).Key
                                                       End Function)
        fx.Ui(Sub() ed.SyntaxEditorMain.Document.Text = text)
        Assert.Equal("IdentifierToken", keyOfLast("total"))
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 0)
        Assert.StartsWith("VariableAssignment", keyOfLast("total"))
        Assert.StartsWith("VariableAssignment", keyOfLast("count"))
        Assert.Equal("SubNameObject", keyOfLast("Report"))
        Assert.Equal("IdentifierToken", keyOfLast("other"))
    End Sub
End Class
