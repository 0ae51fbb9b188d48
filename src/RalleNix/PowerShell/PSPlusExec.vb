Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports PSP.Components.PlusHost.ConsoleHost
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces

Namespace RalleNix.PowerShell
''' <summary>
''' Runs commands for the host in its runspace, either waiting for the result or in the background.
''' It tracks the running pipeline so another thread can cancel it.
''' </summary>
Friend Class PSPlusExec
	' This file contains code the execution of commands in a runspace.
	' Single Command
	' Within Prompt Function
	' Within Host explicit call e.g. GetChar.
	
#Region "Static state variables"
	Private Shared staticStateLock As Object = New Object()
	Private Shared currentExecutorP As PSPlusExec
	''' <summary>
	''' Shared by all threads. Each Execute path saves the old value, sets itself and restores the
	''' old value in Finally, so nested runs behave like a stack and cancelling reaches the
	''' innermost one.
	''' </summary>
	Friend Shared Property CurrentExecutor() As PSPlusExec
		Get
			SyncLock staticStateLock
				Return currentExecutorP
			End SyncLock
		End Get
		Set(ByVal value As PSPlusExec)
			SyncLock staticStateLock
				currentExecutorP = value
			End SyncLock
		End Set
	End Property
	<Flags()> _
	Public Enum ExecutionOptions
		None = 0
		AddOutputter = 1
		AddToHistory = 2
		ReadInputObjects = 4
	End Enum
	''' <summary>
	''' The executor is copied under the static lock and cancelled after that lock is released. If
	''' nothing is running, nothing happens.
	''' </summary>
	Friend Shared Sub CancelCurrentExecutor()
		Dim tempExecutor As PSPlusExec = Nothing

		SyncLock staticStateLock
			tempExecutor = PSPlusExec.CurrentExecutor
		End SyncLock

		' Can't call Cancel within an instance lock because Cancel attempts to acquire the
		' same lock and the Monitor object is not reentrant.
		If tempExecutor IsNot Nothing Then
			tempExecutor.Cancel()
		End If
	End Sub
#End Region
#Region "instance state variables"
	Private instanceStateLock As Object = New Object()
	Private parent As PSPlusHost
	Friend useNestedPipelines As Boolean
	Private isPromptFunctionExecutor As Boolean
	Private pipeline As Pipeline
	Private cancelled As Boolean

	Friend Sub New(ByVal parent As PSPlusHost, ByVal useNestedPipelines As Boolean, ByVal isPromptFunctionExecutor As Boolean)
		Me.parent = parent
		Me.useNestedPipelines = useNestedPipelines
		Me.isPromptFunctionExecutor = isPromptFunctionExecutor
		Reset()
	End Sub
#End Region

#Region "Instance methods"

	''' <summary>
	''' Uses the exception's own ErrorRecord when it carries one. Otherwise it wraps the exception
	''' with the id ConsoleHostAsyncPipelineFailure.
	''' </summary>
	Private Sub AsyncPipelineFailureHandler(ByVal ex As Exception)
		Dim er As ErrorRecord = Nothing
		Dim icer As IContainsErrorRecord = TryCast(ex, IContainsErrorRecord)

		If icer IsNot Nothing Then
			er = icer.ErrorRecord
		End If

		If er Is Nothing Then
			er = New ErrorRecord(ex, "ConsoleHostAsyncPipelineFailure", ErrorCategory.NotSpecified, Nothing)
		End If

		parent.ErrorSerializer.Serialize(er)

	End Sub

	''' <summary>
	''' Stops the pipeline at most once per run. Reset clears cancelled when the run ends, so the
	''' next run can be cancelled again.
	''' </summary>
	Friend Sub Cancel()
		SyncLock instanceStateLock
			If pipeline IsNot Nothing AndAlso Not cancelled Then
				cancelled = True

				' There is a possibility that a prompt is executing a nested
				' pipeline explictly using the nettedPipeline API. To handle
				' that case, the sleep delay gives such a prompt extra time 
				' before the pipeline is stopped. This addresses the immediate
				' need, but is not fully robust. The right solution would
				' require keeping track of and stopping the current executing
				' topmost pipeline.
				If isPromptFunctionExecutor Then
					Thread.Sleep(100)
				End If

				' This runs while instanceStateLock is held, so Reset on the executing thread
				' cannot clear pipeline until Stop returns.
				pipeline.[Stop]()
			End If
		End SyncLock
	End Sub

	''' <summary>
	''' When useNestedPipelines is set, a nested pipeline runs inside the pipeline that is already
	''' executing, as needed from a prompt or a host callback. Otherwise a top-level pipeline is
	''' created.
	''' </summary>
	Friend Function CreatePipeline() As Pipeline
		If Me.useNestedPipelines Then
			Return _
				parent.Runspace.CreateNestedPipeline()
		End If

		Return parent.Runspace.CreatePipeline()
	End Function

	Friend Function CreatePipeline(ByVal command As String, ByVal addToHistory As Boolean) As Pipeline
		If Me.useNestedPipelines Then
			Return _
				parent.Runspace.CreateNestedPipeline(command, addToHistory)
		End If

		Return parent.Runspace.CreatePipeline(command, addToHistory)
	End Function

	''' <summary>
	''' Raised on a pipeline thread. NonBlockingRead takes only what is already buffered, and later
	''' DataReady events deliver the rest.
	''' </summary>
	Private Sub ErrorObjectStreamHandler(ByVal sender As Object, ByVal e As EventArgs)
		Dim reader As PipelineReader(Of Object) = CType(sender, PipelineReader(Of Object))

		For Each obj As Object In reader.NonBlockingRead()
			Dim resultObj As Object = obj
			parent.ErrorSerializer.Serialize(resultObj)
		Next obj
	End Sub

	''' <summary>
	''' Execute the specified command in the runspace.  This method can be called 
	''' by the prompt function executor or by an API call foom a nested prompt.
	''' </summary>
	''' <param name="command">command to execute</param>
	''' <returns>PSObject collection returned by execution</returns>
	Public Overloads Function ExecuteCommand(ByVal command As String) As Collection(Of PSObject)
    Dim results As Collection(Of PSObject) = Nothing
    Dim exceptionThrown As Exception = Nothing

    results = ExecuteCommand(command, exceptionThrown, PSPlusExec.ExecutionOptions.None)

    If exceptionThrown IsNot Nothing Then
      AsyncPipelineFailureHandler(exceptionThrown)
    End If

    Return results
  End Function

	''' <summary>
	''' Execute the specified command, sending output from executed commands
	''' (but not necessarily ReportException(exceptionThrown)) to the Outputter for formatting,
	''' Callers are responsible for reporting ReportException(exceptionThrown) if desired.
	''' </summary>
	''' <param name="command">command to execute</param>
	''' <param name="exceptionThrown">exception reported during execution, if any</param>
	''' <param name="options"></param>
	''' <returns></returns>
	Public Overloads Function ExecuteCommand(ByVal command As String, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception, ByVal options As ExecutionOptions) As Collection(Of PSObject)
		' In a pushed runspace, a bare "exit" in any case becomes exit-pssession, so it leaves the
		' remote session instead of the host. Surrounding spaces are not trimmed, so " exit" is
		' passed on unchanged.
		If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed AndAlso command.toLower() = "exit" Then command = "exit-pssession"
		Dim tempPipeline As Pipeline = CreatePipeline(command, CBool(options And ExecutionOptions.AddToHistory))
		
		Dim results As Collection(Of PSObject) = ExecuteCommandHelper(tempPipeline, exceptionThrown, options)

		tempPipeline.Dispose()

		CleanUp()
		Return results
	End Function

	Private Sub CleanUp()
		Return
	End Sub
	''' <summary>
	''' execute single command without ReportException(exceptionThrown)-ing errors
	''' If command is not found
	''' </summary>
	''' <param name="command"></param>
	''' <param name="exceptionThrown"></param>
	''' <param name="options"></param>
	''' <param name="args"></param>
	''' <returns></returns>
	Public Overloads Function ExecuteCommand(ByVal command As String, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception, ByVal options As ExecutionOptions, ByVal args As System.Collections.Hashtable) As Collection(Of PSObject)
		' Runs one command by name, not as script text, and each args entry becomes a named
		' parameter. If args is Nothing, the command gets no parameters.
		Dim tempPipeline As Pipeline = CreatePipeline()
		Dim cmd As New Command(command, False)
		Dim entry As System.Collections.DictionaryEntry
		Dim e As System.Collections.IDictionaryEnumerator
		If Not args Is Nothing Then
			e = args.GetEnumerator()
			Do While e.MoveNext()
				entry = CType(e.Current, System.Collections.DictionaryEntry)
				cmd.Parameters.Add(CStr(entry.Key), entry.Value)
			Loop
		End If
		tempPipeline.Commands.Add(cmd)
		Dim results As Collection(Of PSObject) = ExecuteCommandHelper(tempPipeline, exceptionThrown, options)

		tempPipeline.Dispose()

		CleanUp()
		Return results
	End Function
	''' <summary>
	''' Execute the specified command.  Use only for commands that return a simple
	''' (non-IEnumerable) object that is passed through the formating/outputter
	''' subsystem (which also deals with ETS views and extensions).
	''' </summary>
	''' <param name="command">command to execute</param>
	''' <returns></returns>
	Public Function ExecuteCommandAndGetResultAsBool(ByVal command As String) As Boolean
		Dim e As Exception = Nothing
		Return ExecuteCommandAndGetResultAsBool(command, e)
	End Function
	''' <summary>
	''' An exception or no output gives False. More than one object gives True. A single object uses
	''' PowerShell truthiness, so $false, 0 and "" give False.
	''' </summary>
	Public Function ExecuteCommandAndGetResultAsBool(ByVal command As String, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception) As Boolean
		exceptionThrown = Nothing
		Dim result As Boolean = False
		Dim tempResultCollection As Collection(Of PSObject) = ExecuteCommand(command, exceptionThrown, ExecutionOptions.None)
		' If there was an exception, treat as no value returned
		If exceptionThrown IsNot Nothing Then
			Return False
		End If
		' If there is no result, return false.
		If tempResultCollection Is Nothing OrElse tempResultCollection.Count = 0 Then
			Return False
		End If
		' If there is more than one result, return true.
		If tempResultCollection.Count > 1 Then
			result = True
		Else
			' If there is one result, return result.
			If CBool(LanguagePrimitives.IsTrue(tempResultCollection(0))) Then
				result = True
			Else
				result = False
			End If
		End If
		Return result
	End Function

	Public Function ExecuteCommandAndGetResultAsString(ByVal command As String) As String
		Dim e As Exception = Nothing
		Return ExecuteCommandAndGetResultAsString(command, e)
	End Function
	''' <summary>
	''' Returns Nothing on an exception or when there is no output. Otherwise it returns the first
	''' object's base object as text, and any further objects are ignored.
	''' </summary>
	Public Function ExecuteCommandAndGetResultAsString(ByVal command As String, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception) As String
		exceptionThrown = Nothing
		Dim result As String = Nothing
		Dim tempResultCollection As Collection(Of PSObject) = ExecuteCommand(command, exceptionThrown, ExecutionOptions.None)
		' If there was an exception, treat as no value returned
		If exceptionThrown IsNot Nothing Then
			Return Nothing
		End If
		' If there is no result, return nothing.
		If tempResultCollection Is Nothing OrElse tempResultCollection.Count = 0 Then
			Return Nothing
		End If
		' A null first object gives String.Empty, so callers can tell "null output" apart from "no
		' output" (Nothing).
		If tempResultCollection(0) Is Nothing Then
			Return String.Empty
		End If
		Dim basePsObject As PSObject = tempResultCollection(0)
		If basePsObject IsNot Nothing Then
			result = basePsObject.BaseObject.ToString()
		Else
			result = tempResultCollection(0).ToString()
		End If

		' If there is one result, return result.

		Return result
	End Function

	' async methods
	' before executing async, we save cancel the current executing pipeline.
	' WaitFonAsyncCommandToFinish allows us to see when the pipeline has completed.

	''' <summary>
	''' Execute the specified command in the runspace asychronously.  This method can be called 
	''' by the prompt function executor or by an API call foom a nested prompt.
	''' Called for single commands.
	''' </summary>
	''' <param name="command">command to execute</param>
	Friend Sub ExecuteCommandAsync(ByVal command As String, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception, ByVal options As ExecutionOptions)
		Using tempPipeline As Pipeline = parent.Runspace.CreatePipeline(command, CBool(options And ExecutionOptions.AddToHistory))
			ExecuteCommandAsyncHelper(tempPipeline, exceptionThrown, options)
		End Using
	End Sub

	''' <summary>
	''' Execute the specified command in the runspace asychronously.  This method can be called 
	''' by the prompt function executor or by an API call foom a nested prompt.
	''' Called for single commands.
	''' </summary>
	''' <param name="command">command to execute</param>
	Friend Sub ExecuteCommandAsyncHelper(ByVal tempPipeline As Pipeline, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception, ByVal options As ExecutionOptions)
		' Order matters. Stream handlers and the wait handle are attached before InvokeAsync, so
		' no output or final state change is missed. Input is closed after the writes, so the
		' pipeline can finish and Wait can return.
		exceptionThrown = Nothing

		Dim oldExecutor As PSPlusExec = PSPlusExec.CurrentExecutor
		PSPlusExec.CurrentExecutor = Me

		SyncLock instanceStateLock
			pipeline = tempPipeline
		End SyncLock

		Try
			' With a single command in text mode, its errors are merged into output before
			' Out-Default is added. When the pipeline has more than one command, errors stay on
			' the error stream.
			If (options And ExecutionOptions.AddOutputter) > 0 AndAlso parent.OutputFormat = Serialization.DataFormat.Text Then
				If tempPipeline.Commands.Count = 1 Then
					tempPipeline.Commands(0).MergeMyResults(PipelineResultTypes.Error, PipelineResultTypes.Output)
				End If
				tempPipeline.Commands.Add("out-default")
			End If

  
			' no need to redirect error, it already goes to the right place (unlike
			' the synchronous case where we need to merge error into output so we
			' can send them both to the Out-Default command in the same order as
			' they were generated).
			AddHandler tempPipeline.Output.DataReady, AddressOf OutputObjectStreamHandler

			AddHandler tempPipeline.Error.DataReady, AddressOf ErrorObjectStreamHandler

			' Create a wait event that will be triggered when the pipeline completes.
			Dim finished As New PipelineFinishedWaitHandle(tempPipeline)

			' If the pipeline finishes before Wait is called, the wait handle is already set and
			' Wait returns at once.
			tempPipeline.InvokeAsync()

			' support reading objects piped from CLIXML serialized objects
			If (options And ExecutionOptions.ReadInputObjects) > 0 AndAlso parent.IsStandardInputRedirected Then
				Dim deserializer As New PSDeserialize(parent.InputFormat, "Input", parent.StandardInReader)
				Dim inputObj As Object
				Do
					inputObj = deserializer.Deserialize()
					If inputObj Is Nothing Then
						Exit Do
					End If
					' use try/catch to avoid an enum wait/dispose race condition.
					Try
						' Writes fail with PipelineClosedException once the pipeline has ended,
						' and the rest of the input is dropped.
						tempPipeline.Input.Write(inputObj)
					Catch e As PipelineClosedException
						Exit Do
					End Try
				Loop While Not deserializer.AtEnd
				deserializer.[End]()
			End If

			' Input is closed even when nothing was written. A command that reads pipeline input
			' would otherwise never end, and Wait would block forever.
			tempPipeline.Input.Close()

			' Wait for the pipeline to finish executing.
			finished.Wait()
			finished.Close()

			' In text mode the failure is handed back to the caller. In other formats it is
			' written as an error record and exceptionThrown stays Nothing.
			If tempPipeline.PipelineStateInfo.State = PipelineState.Failed AndAlso tempPipeline.PipelineStateInfo.Reason IsNot Nothing Then
				If parent.OutputFormat = Serialization.DataFormat.Text Then
					exceptionThrown = tempPipeline.PipelineStateInfo.Reason
				Else
					AsyncPipelineFailureHandler(tempPipeline.PipelineStateInfo.Reason)
				End If
			End If
		Catch e As Exception
			PSPlusHost.CheckForSevereException(e)
			exceptionThrown = e
		Finally
			' Runs on success and on failure. After this no stale pipeline is left for Cancel to
			' stop.
			PSPlusExec.CurrentExecutor = oldExecutor
			Reset()
		End Try
	End Sub

	''' <summary>
	''' Execute the specified pipeline.  This method can be called by
	''' the prompt function executor or by an API call foom a nested prompt.
	''' 
	''' </summary>
	''' <param name="command">Specified command to execute.</param>
	''' <param name="exceptionThrown">Exception reported during execution.</param>
	''' <param name="options"></param>
	''' <returns>Result from the execution</returns>
	Friend Function ExecuteCommandHelper(ByVal tempPipeline As Pipeline, <System.Runtime.InteropServices.Out()> ByRef exceptionThrown As Exception, ByVal options As ExecutionOptions) As Collection(Of PSObject)
		exceptionThrown = Nothing

		Dim results As Collection(Of PSObject) = Nothing

		If CBool(options And ExecutionOptions.AddOutputter) Then
			' Add merged pipeline result to 'Pipeline' variable.
			' At the end of the pipeline execution, it will have the same
			' semantics as $Error, i.e. it will contain the results of the
			' last pipeline execution.

			If tempPipeline.Commands.Count = 1 Then
				tempPipeline.Commands(0).MergeMyResults(PipelineResultTypes.Error, PipelineResultTypes.Output)
			End If

			' tee-object copies every object into $Pipeline before out-default takes them, so the
			' last run's results stay available the way $Error is.
			Dim teeCmd As New Command("tee-object", False, True)
			teeCmd.Parameters.Add("variable", "Pipeline")
			tempPipeline.Commands.Add(teeCmd)

			'Add Outputter

			tempPipeline.Commands.Add("out-default")
		End If

		Dim oldExecutor As PSPlusExec = PSPlusExec.CurrentExecutor
		PSPlusExec.CurrentExecutor = Me

		SyncLock instanceStateLock
			pipeline = tempPipeline
		End SyncLock

		Try
			' Blocks until the pipeline ends. Exceptions, including one from a Cancel on another
			' thread, are returned in exceptionThrown rather than thrown.
			results = tempPipeline.Invoke()
		Catch e As Exception
			CLog.WriteLog("Error :" & e.Message & vbCrLf & e.Source & vbCrLf & e.StackTrace)
			PSPlusHost.CheckForSevereException(e)
			exceptionThrown = e
		Finally
			PSPlusExec.CurrentExecutor = oldExecutor
			Reset()
		End Try

		Return results
	End Function

	''' <summary>
	''' Forwards background output objects to the executor output stream.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub OutputObjectStreamHandler(ByVal sender As Object, ByVal e As EventArgs)
		' This reader in Runspaces namespace.
		Dim reader As PipelineReader(Of PSObject) = CType(sender, PipelineReader(Of PSObject))

		For Each obj As PSObject In reader.NonBlockingRead
			Dim read As PSObject = obj        
			parent.OutputSerializer.Serialize(read)
		Next 
	End Sub

	''' <summary>
	''' Called from the constructor and after every run, so a new run starts with no pipeline and
	''' not cancelled.
	''' </summary>
	Private Sub Reset()
		SyncLock instanceStateLock
			pipeline = Nothing
			cancelled = False
		End SyncLock
	End Sub

#End Region

#Region "PipelineFinishedWaitHandle helper class"
	''' <summary>
	''' Signals once the pipeline reaches Completed, Failed or Stopped. A ManualResetEvent stays
	''' set, so a late Wait does not block.
	''' </summary>
	Private Class PipelineFinishedWaitHandle

		Friend Sub New(ByVal p As Pipeline)
			AddHandler p.StateChanged, AddressOf PipelineStateChangedHandler
		End Sub

		Private Sub PipelineStateChangedHandler(ByVal sender As Object, ByVal e As PipelineStateEventArgs)
			If e.PipelineStateInfo.State = PipelineState.Completed OrElse e.PipelineStateInfo.State = PipelineState.Failed OrElse e.PipelineStateInfo.State = PipelineState.[Stopped] Then
				eventHandle.[Set]()
			End If
		End Sub

		Friend Sub Wait()
			eventHandle.WaitOne()
		End Sub

		Friend Sub Close()
			eventHandle.Close()
		End Sub

		Private eventHandle As New ManualResetEvent(False)
	End Class
#End Region
End Class
End Namespace
