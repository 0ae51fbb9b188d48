' Runs PowerShell commands in a private runspace on a timer thread and reports the errors they
' raise. setupRunspace must run first: it opens the runspace, publishes host objects as session
' variables and starts a one-shot 25 ms timer. ExecuteCmd only stores the command and its error
' options in fields. Each timer tick hands any pending _cmd to ExecuteCmdLoop, which runs it,
' keeps the output in _results, sets _haserror and clears bExecuteSilentWaitSQL when done.
' cancelExecute stops the running pipeline.
Imports System.ServiceProcess
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation.Provider
Imports System.Management.Automation.Host
Imports PSP.ClientObjects
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Net.Mail
Imports ActiproSoftware.UI.WinForms.Controls.VSNetTreeView
Imports ActiproSoftware.ProductSuite
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.WinUICore.Filtering
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Management
Imports System.DirectoryServices
Imports System.Timers

Public Class SQLRunSpace

    Public runspaceSQL As Runspace
    Public runspaceConfigurationSQL As RunspaceConfiguration
    Private _initObjectsSQL As New Collection
    Public bExecuteSilentWaitSQL As Boolean = False
    Public _Pipeline As Pipeline = Nothing
    Public _results As Collection(Of PSObject) = Nothing
    Public _cmd As String = ""
    Public _show As Boolean = False
    Public _errorTitle As String = ""
    Public _errorMessage As String = ""
    Public _haserror As Boolean = False
    ''' <summary>
    ''' This is a one-shot timer that the tick handler re-enables, so ticks never overlap and a long
    ''' command only delays the next tick.
    ''' </summary>
    Public WithEvents TimerDo As New System.Timers.Timer(25)


    ''' <summary>
    ''' Breaks a message into lines of roughly MaxLineLen characters by turning a space into a line
    ''' break near each multiple. Each pass keeps the first MaxLineLen*i-1 characters and, from
    ''' position MaxLineLen*i on, replaces only the first space. A 200-character text with the
    ''' default 80 gets CInt(2.5)=2 passes, breaking at the first space from position 80 and then
    ''' from 160. The two-character breaks already inserted shift the later positions.
    ''' </summary>
    Public Function WordWrap(ByVal Text As String, Optional ByVal MaxLineLen As Integer = 80)

        For i As Integer = 1 To CInt(Len(Text) / MaxLineLen)

            Text = Mid(Text, 1, MaxLineLen * i - 1) & Replace(Text, " ", vbNewLine, MaxLineLen * i, 1, vbTextCompare)

        Next

        WordWrap = Text

    End Function


    ''' <summary>
    ''' Stops the running pipeline, which makes its Invoke in ExecuteCmdLoop throw; that exception
    ''' is logged there. Clearing _cmd keeps a queued command from starting on the next tick.
    ''' </summary>
    Public Sub cancelExecute()
        _Pipeline.Stop()
        _cmd = ""
        bExecuteSilentWaitSQL = True
    End Sub


    ''' <summary>
    ''' Queues the command rather than running it, so the next timer tick picks up _cmd.
    ''' errorMessage may contain {Error}, which is replaced by the exception message when showerror
    ''' is set.
    ''' </summary>
    Public Sub ExecuteCmd(ByVal cmd As String, Optional errorTitle As String = "", Optional errorMessage As String = "", Optional ByVal showerror As Boolean = False)
        _cmd = cmd
        _show = showerror
        _errorTitle = errorTitle
        _errorMessage = errorMessage

    End Sub

    Public Sub ExecuteCmdLoop(ByVal cmd As String, Optional ByVal showerror As Boolean = False)
        ' _cmd is cleared first so the next tick does not run the same command again.
        _cmd = ""

        Try
            ' The hash code of the newest $error entry, or 0 when the list is empty, is taken
            ' before and after the command. A different non-zero value afterwards means the
            ' command added an error.
            Dim i As Integer = Me.runspaceSQL.CreatePipeline("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }").Invoke()(0).ToString
            Try
                _results = Nothing
                _Pipeline = Me.runspaceSQL.CreatePipeline(cmd)
                ' Exceptions from Invoke, including a stop from cancelExecute, are only logged;
                ' the $error check below still runs.
                _results = _Pipeline.Invoke()
            Catch ex As Exception
                CLog.WriteLog("Error executecmd: " + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            Dim e As Integer = Me.runspaceSQL.CreatePipeline("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }").Invoke()(0).ToString
            If e <> i AndAlso e <> "0" Then
                Dim results As Collection(Of PSObject) = Me.runspaceSQL.CreatePipeline("$error[0]").Invoke()
                Dim errRecord As ErrorRecord = Nothing
                If results IsNot Nothing Then
                    If results.Count > 0 Then
                        If results(0) IsNot Nothing Then

                            Dim itype As String = results(0).BaseObject.GetType.Name.ToLower
                            If itype = "errorrecord" Then
                                errRecord = CType(results(0).BaseObject, ErrorRecord)
                            Else
                                ' When the newest entry is not an ErrorRecord, the entry before it
                                ' is tried.
                                results = Me.runspaceSQL.CreatePipeline("$error[1]").Invoke()
                                If results IsNot Nothing AndAlso results.Count > 0 AndAlso results(0) IsNot Nothing AndAlso TypeOf results(0).BaseObject Is ErrorRecord Then
                                    errRecord = CType(results(0).BaseObject, ErrorRecord)
                                End If
                            End If

                            If errRecord Is Nothing Then
                                CLog.WriteLog("Error executecmd: " & vbCrLf & GlobalVars.currentRunningScript)
                            ElseIf showerror Then
                                ' Without a custom message, the raw exception text is shown,
                                ' wrapped to 80 characters.
                                If _errorMessage = "" Then
                                    GlobalVars._mainapp.meMessageBox(WordWrap(errRecord.Exception.Message, 80), _errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, False)
                                Else
                                    GlobalVars._mainapp.meMessageBox(_errorMessage.Replace("{Error}", errRecord.Exception.Message), _errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, False)
                                End If
                            Else
                                CLog.WriteLog("Error executecmd: " & WordWrap(errRecord.Exception.Message, 80) & vbCrLf & GlobalVars.currentRunningScript)
                            End If
                        End If
                    End If
                End If
                ' This is set whenever a new error was detected, even if no ErrorRecord could be
                ' recovered for reporting.
                _haserror = True
            Else
                _haserror = False
            End If

            bExecuteSilentWaitSQL = False

        Catch ex As Exception
            CLog.WriteLog("Error executecmd: " + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            bExecuteSilentWaitSQL = False
        End Try

    End Sub

    ''' <summary>
    ''' Creates and opens the runspace, then publishes each init object as a session variable named
    ''' by its PublicName. A HostController that fails to construct is logged and skipped. The timer
    ''' starts last, so ticks begin only once the runspace is open.
    ''' </summary>
    Public Sub setupRunspace()
        Me.runspaceConfigurationSQL = System.Management.Automation.Runspaces.RunspaceConfiguration.Create
        Me.runspaceSQL = System.Management.Automation.Runspaces.RunspaceFactory.CreateRunspace(Me.runspaceConfigurationSQL)
        CLog.WriteLog("RunspaceHelp Create : " & Now.ToString)
        Me.runspaceSQL.Open()
        CLog.WriteLog("RunspaceHelp Open : " & Now.ToString)

        'Add this to the initialization collection:
        Try
            _initObjectsSQL.Add(New HostController(), Nothing, Nothing, Nothing)
        Catch ex As Exception
            CLog.WriteLog("Component Init Failure: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Dim initObject
        For Each initObject In _initObjectsSQL
            runspaceSQL.SessionStateProxy.SetVariable(initObject.PublicName, initObject)
        Next

        TimerDo.Interval = 25
        TimerDo.AutoReset = False
        TimerDo.Enabled = True

    End Sub
    Private Sub TimerDo_Tick(sender As Object, e As System.EventArgs) Handles TimerDo.Elapsed
        ' The tick runs on a pool thread, which has no window messages to pump: Mono's DoEvents
        ' there takes X events of the UI thread, which may then wait for one for ever.
        If _cmd <> "" Then
            ExecuteCmdLoop(_cmd, _show)
        End If

        ' The timer stops itself once the application is exiting.
        ' Otherwise it is started again for the next tick after this one has finished.
        If GlobalVars._isExiting Then
            TimerDo.Enabled = False
        Else
            TimerDo.Enabled = True
        End If
    End Sub

End Class
