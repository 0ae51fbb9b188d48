' The running program, shared by the tests that need the main window or the console host.
' Use: put <Collection("App")> on the test class and take an AppFixture in its constructor.
'   fixture.App                      the main window (PSPlusApp, its default instance)
'   fixture.Ui(Function() ...)       runs code on the window's UI thread and returns its result
'   fixture.Ui(Sub() ...)            the same without a result
'   fixture.TypeLine("1+1")          waits for the prompt, types the line and Enter into the
'                                    console, as the keyboard does, waits for the next prompt,
'                                    returns what followed it
'   fixture.WaitForPrompt()          waits until what was sent to the console has run
'   fixture.Prompts                  how many prompts the console has shown
'   fixture.ConsoleText              all the console shows
'   fixture.Click(App.ButtonItemX)   clicks a ribbon button (raises its Click on the UI thread)
' The program starts once for all these tests (the first run's welcome wizard is closed); at the
' end the fixture types "exit", which must end the program.
Imports System.Linq
Imports System.Threading
Imports PSP.Components.PlusHost

Partial Public Class AppFixture
    Implements IDisposable

    Friend App As PSPlusApp
    Private ReadOnly _ui As Thread
    Private _prompts As Integer
    Private _shown As Boolean

    Public Sub New()
        ' The program finds its data files (Internal\, Profile\) beside the running exe.
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Internal")) Then Throw New InvalidOperationException("run the xunit runner copied next to PSP.Tests.dll: the program's Internal folder must be beside the exe")
        _ui = New Thread(Sub()
                             App = PSP.My.MyProject.Forms.PSPlusApp
                             AddHandler App.Shown, Sub() _shown = True
                             Application.Run(App)
                         End Sub)
        _ui.SetApartmentState(ApartmentState.STA)
        _ui.IsBackground = True
        _ui.Start()
        WaitFor(Function() _shown AndAlso main.EngineState = main.EngineStateMode.InputLoop, "the console prompt")
        AddHandler App.PlusHost1.onInputLoop, Sub(exec) Interlocked.Increment(_prompts)
        ' The host is ready once its ready handler has run; on a first run it shows the wizard.
        WaitFor(Function() Ui(Function()
                                  For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                      If TypeOf f Is WizardForm Then f.Close()
                                  Next
                                  Return App.ButtonItemProfiles.Enabled
                              End Function), "the host's ready handler")
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String, Optional ByVal seconds As Integer = 120)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > until Then Throw New TimeoutException("waited in vain for " & what)
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' A mono run of arguments from the tests' folder, its output redirected, with home as its
    ''' home folder (the program keeps its settings and caches there).
    ''' </summary>
    Friend Shared Function MonoInHome(ByVal arguments As String, ByVal home As String) As Diagnostics.ProcessStartInfo
        Dim psi As New Diagnostics.ProcessStartInfo("mono", arguments)
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(home, ".local", "share")
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        Return psi
    End Function

    Public Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Return CType(App.Invoke(f), T)
    End Function

    Public Sub Ui(ByVal a As Action)
        App.Invoke(a)
    End Sub

    Public Sub Click(ByVal item As Object)
        Ui(Sub() item.GetType.GetMethod("RaiseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, Nothing))
    End Sub

    ''' <summary>
    ''' How many prompts the console has shown since the fixture started.
    ''' </summary>
    Public ReadOnly Property Prompts() As Integer
        Get
            Return _prompts
        End Get
    End Property

    Public ReadOnly Property ConsoleText() As String
        Get
            Return App.ct.GetText()
        End Get
    End Property

    ''' <summary>
    ''' Types line and Enter into the console and waits until the prompt is back; returns the
    ''' console rows below the one the line was typed on.
    ''' </summary>
    Public Function TypeLine(ByVal line As String, Optional ByVal seconds As Integer = 60) As String
        WaitForPrompt(seconds)
        Dim n As Integer = _prompts
        Dim row As Integer = App.ct.CursorPosition.Y
        NativeAPI.Native.SendText(line & vbCr)
        WaitFor(Function() _prompts > n, "the prompt after " & line, seconds)
        Return RowsAfter(row, line)
    End Function

    ''' <summary>
    ''' The console rows below the line typed on row: a line longer than the console's width
    ''' (the prompt shows the working folder) goes on over the next rows.
    ''' </summary>
    Friend Function RowsAfter(ByVal row As Integer, ByVal line As String) As String
        Dim rows As String() = ConsoleText.Split({vbCrLf}, StringSplitOptions.None)
        Dim first As Integer = row + 1
        Dim typed As String = ""
        For i As Integer = row To rows.Length - 1
            typed &= rows(i)
            If typed.Contains(line) Then
                first = i + 1
                Exit For
            End If
        Next
        first = Math.Min(first, rows.Length)
        Return String.Join(vbCrLf, rows, first, rows.Length - first)
    End Function

    ''' <summary>
    ''' Waits until the console waits at its prompt with nothing typed ahead: what was sent before
    ''' (by a button, a menu or typed keys) has run and its prompt is shown. The engine enters its
    ''' input loop just before it reports the prompt, so that state must hold, with no new prompt,
    ''' for a moment.
    ''' </summary>
    Public Sub WaitForPrompt(Optional ByVal seconds As Integer = 60)
        Dim atPrompt As Func(Of Boolean) = Function() main.EngineState = main.EngineStateMode.InputLoop AndAlso Not App.ct.KeyAvailable
        WaitFor(Function()
                    If Not atPrompt() Then Return False
                    Dim n As Integer = _prompts
                    Thread.Sleep(100)
                    Return atPrompt() AndAlso _prompts = n
                End Function, "the console's prompt", seconds)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A program a test has ended (File > Exit) gets no more input: a line it would still run
        ' keeps its engine busy while the runner unloads the tests.
        If Not _ui.IsAlive Then Return
        NativeAPI.Native.SendText("exit" & vbCr)
        ' Documents the tests left modified are not saved: the save prompt at exit is answered No.
        ' If the console does not end it (it may still be busy with what a test left), the window
        ' is closed as the user would; the program must end then.
        For i As Integer = 1 To 60
            If _ui.Join(1000) Then Return
            If i = 30 Then Ui(Sub() App.Close())
            Try
                Ui(Sub()
                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                           If TypeOf f Is SaveAllDialog Then f.DialogResult = DialogResult.No
                       Next
                   End Sub)
            Catch ex As Exception
            End Try
        Next
        Throw New Exception("neither exit nor closing the window ended the program")
    End Sub

End Class

<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class
