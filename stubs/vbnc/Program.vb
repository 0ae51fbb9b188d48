' Stand-in for vbnc, the Mono VB compiler: Mono's VB CodeDOM provider (VBCodeProvider) starts
' "vbnc" from the PATH with vbnc's command line and reads its messages. This hands the command line
' on to the VB compiler of the dotnet SDK (sdk/<version>/Roslyn/bincore/vbc.dll, or the file named
' by the environment variable PSP_VBC), compiling against Mono's framework assemblies, and writes
' that compiler's messages in the form the provider reads: "file(line,column) : Error BC30451: text".
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Vbnc

    Module Program

        Function Main(ByVal args As String()) As Integer
            Dim vbc As String = Environment.GetEnvironmentVariable("PSP_VBC")
            If String.IsNullOrEmpty(vbc) Then vbc = FindVbc()
            If vbc Is Nothing OrElse Not File.Exists(vbc) Then
                Console.WriteLine(": Error VBNC2000: the VB compiler of the dotnet SDK (vbc.dll) was not found; PSP_VBC may name it")
                Return 1
            End If
            ' The compiled program runs under Mono: mscorlib and the VB runtime come from Mono's folder.
            Dim framework As String = Path.GetDirectoryName(GetType(Object).Assembly.Location)
            Dim line As New StringBuilder(Quote(vbc) & " -nologo -sdkpath:" & Quote(framework))
            ' Mono takes the program's backslash paths (MONO_IOMAP); the SDK compiler does not.
            For Each a As String In args
                line.Append(" ").Append(Quote(If(Path.DirectorySeparatorChar = "/"c, a.Replace("\"c, "/"c), a)))
            Next
            Dim exitCode As Integer
            Dim lines As String() = Run(line.ToString(), exitCode).Split({vbLf}, StringSplitOptions.None)
            ' "file(line) : error BC30451: text", then the source line and "~~~" under the place.
            Dim diagnostic As New Regex("^(?<file>.*?)(\((?<line>\d+)\))? : (?<level>error|warning) (?<number>\w+): (?<message>.*)$")
            For i As Integer = 0 To lines.Length - 1
                Dim m As Match = diagnostic.Match(lines(i).TrimEnd(ControlChars.Cr))
                If Not m.Success Then Continue For
                Dim where As String = ""
                If m.Groups("line").Success Then
                    Dim column As Integer = 1
                    For j As Integer = i + 1 To Math.Min(i + 3, lines.Length - 1)
                        If lines(j).Trim().Length > 0 AndAlso lines(j).Trim().Trim("~"c).Length = 0 Then
                            column = lines(j).IndexOf("~"c) + 1
                            Exit For
                        End If
                    Next
                    where = m.Groups("file").Value & "(" & m.Groups("line").Value & "," & column & ") "
                End If
                Console.WriteLine("{0}: {1} {2}: {3}", where, If(m.Groups("level").Value = "error", "Error", "Warning"), m.Groups("number").Value, m.Groups("message").Value)
            Next
            Return exitCode
        End Function

        ''' <summary>The vbc.dll of the newest SDK that "dotnet --list-sdks" names, or Nothing.</summary>
        Private Function FindVbc() As String
            Dim found As String = Nothing
            For Each sdk As String In Run("--list-sdks", 0).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim m As Match = Regex.Match(sdk, "^(\S+) \[(.*)\]")
                If Not m.Success Then Continue For
                Dim candidate As String = Path.Combine(m.Groups(2).Value, m.Groups(1).Value, "Roslyn", "bincore", "vbc.dll")
                If File.Exists(candidate) Then found = candidate
            Next
            Return found
        End Function

        ''' <summary>Runs dotnet with the arguments; returns what it wrote.</summary>
        Private Function Run(ByVal arguments As String, ByRef exitCode As Integer) As String
            Dim info As New ProcessStartInfo("dotnet", arguments)
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            info.RedirectStandardError = True
            Try
                Using p As Process = Process.Start(info)
                    Dim err = p.StandardError.ReadToEndAsync()
                    Dim out As String = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    exitCode = p.ExitCode
                    Return out & err.Result
                End Using
            Catch ex As ComponentModel.Win32Exception
                exitCode = 1
                Return "vbnc : error VBNC2001: dotnet could not be started: " & ex.Message
            End Try
        End Function

        Private Function Quote(ByVal s As String) As String
            Return """" & s.Replace("""", "\""") & """"
        End Function

    End Module

End Namespace
