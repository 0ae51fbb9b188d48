Imports System.Management.Automation.Runspaces
Imports PSP.Components.PlusHost.ConsoleHost
Imports PSP.RalleNix.PowerShell

''' <summary>
''' Checks that PSPlusExec runs Get-ChildItem by name with a LiteralPath parameter on a host's
''' opened runspace and returns objects naming exactly the two files written.
''' </summary>
Public Class EngineTests
    ' The host runs one command by name with named parameters through PSPlusExec and gets the
    ' engine's objects back.
    <Fact>
    Public Sub ExecuteCommandRunsGetChildItemOnAFolder()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "one.txt"), "1")
        File.WriteAllText(Path.Combine(dir, "two.ps1"), "2")
        ' Passing True to Activator allows a constructor that is not public.
        Dim host As PSPlusHost = CType(Activator.CreateInstance(GetType(PSPlusHost), True), PSPlusHost)
        host.Runspace = RunspaceFactory.CreateRunspace()
        host.Runspace.Open()
        Try
            Dim ex As Exception = Nothing
            Dim items = New PSPlusExec(host, False, False).ExecuteCommand("Get-ChildItem", ex, PSPlusExec.ExecutionOptions.None, New Hashtable From {{"LiteralPath", dir}})
            Assert.Null(ex)
            ' Sorting makes the check independent of the order in which files are listed.
            Dim names = items.Select(Function(o) CStr(o.Properties("Name").Value)).OrderBy(Function(n) n).ToArray()
            Assert.Equal(New String() {"one.txt", "two.ps1"}, names)
        Finally
            ' The runspace is closed and the folder removed even when an assertion fails.
            host.Runspace.Close()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
