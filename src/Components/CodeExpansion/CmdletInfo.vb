' Turns PowerShell help output for a command into typed objects used for code expansion.
' GenerateCmdletInfo runs "get-help <name> -full" through either the main application or a given
' runspace, and it requires exactly one result object. It reads name, synopsis, description,
' examples, related links and parameters off that object into ParseCmdletInfo, ParseExample and
' ParseCmdletParameter. Example code is split into lines and joined until Parser.ParseCode reports
' no errors. A second get-command call attaches the snap-in or module, and GetString and
' GetStringCollection are the shared readers for every property.
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

Namespace Components.CodeExpansion

	''' <summary>
	''' Holds one parameter's help fields as plain text, filled by GetParameter; the fields start as
	''' "" but become Nothing wherever GetString finds no matching property.
	''' </summary>
	Class ParseCmdletParameter
		Public Sub New()

		End Sub
		Private _name As String = ""
		'''<summary>Description</summary>
		Private _description As Collections.ObjectModel.Collection(Of String)
		'''<summary>position</summary>
		Private _position As String = ""
		'''<summary>accept pipeline input</summary>
		Private _pipe As String = ""
		'''<summary>required</summary>
		Private _req As String = ""
		'''<summary>Globbing</summary>
		Private _glob As String = ""
		'''<summary>default value</summary>
		Private _defaultvalue As String = ""
		'''<summary>possible values</summary>
		Private _possible As SortedDictionary(Of String, Collection(Of String)) = Nothing
		''' <summary>
		''' Filled from the help object's "parametervalue" property.
		''' </summary>
		Private _partype As String = ""
		Public Property parametertype() As String
			Get
				Return _partype
			End Get
			Set(ByVal value As String)
				_partype = value
			End Set
		End Property

		''' <summary>
		''' Maps each possible value to its description lines; stays Nothing unless the help had a
		''' "possiblevalues" property with a "possiblevalue" inside it.
		''' </summary>
		Public Property possibleValues() As SortedDictionary(Of String, Collection(Of String))
			Get
				Return _possible
			End Get
			Set(ByVal value As SortedDictionary(Of String, Collection(Of String)))
				_possible = value
			End Set
		End Property
		Public Property defaultvalue() As String
			Get
				Return _defaultvalue
			End Get
			Set(ByVal value As String)
				_defaultvalue = value
			End Set
		End Property

		Public Property globbing() As String
			Get
				Return _glob
			End Get
			Set(ByVal value As String)
				_glob = value
			End Set
		End Property

		Public Property required() As String
			Get
				Return _req
			End Get
			Set(ByVal value As String)
				_req = value
			End Set
		End Property

		Public Property acceptPipeline() As String
			Get
				Return _pipe
			End Get
			Set(ByVal value As String)
				_pipe = value
			End Set
		End Property

		Public Property Position() As String
			Get
				Return _position
			End Get
			Set(ByVal value As String)
				_position = value
			End Set
		End Property

		Public Property Description() As Collections.ObjectModel.Collection(Of String)
			Get
				Return _description
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of String))
				_description = value
			End Set
		End Property

		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
			End Set
		End Property
	End Class
	''' <summary>
	''' One help example: Code is the raw example text, Codelines the statements GetExample extracts
	''' from it, and Description the prompt prefix that is stripped from each line.
	''' </summary>
	Class ParseExample
		Public Sub New()

		End Sub
		Private _header As String = ""
		Private _remarks As Collections.ObjectModel.Collection(Of String)
		Private _code As String = ""
		''' <summary>
		''' Left uninitialized; GetExample always assigns it before reading it.
		''' </summary>
		Private _description As String
		''' <summary>
		''' Created up front so GetExample can Add lines without assigning a collection first.
		''' </summary>
		Private _codelines As New ObjectModel.Collection(Of String)

		Public Property Codelines() As ObjectModel.Collection(Of String)
			Get
				Return _codelines
			End Get
			Set(ByVal value As ObjectModel.Collection(Of String))
				_codelines = value
			End Set
		End Property

		Public Property Description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				_description = value
			End Set
		End Property

		Public Property Code() As String
			Get
				Return _code
			End Get
			Set(ByVal value As String)
				_code = value
			End Set
		End Property

		Public Property Remarks() As Collections.ObjectModel.Collection(Of String)
			Get
				Return _remarks
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of String))
				_remarks = value
			End Set
		End Property

		Public Property Header() As String
			Get
				Return _header
			End Get
			Set(ByVal value As String)
				_header = value
			End Set
		End Property
	End Class
	''' <summary>
	''' Examples, links and parameters start as empty collections so GenerateCmdletInfo can Add to
	''' them directly; description stays Nothing until set. Snapin is filled only for cmdlets and
	''' ModuleInfo only for other command types.
	''' </summary>
	Class ParseCmdletInfo
		Public Sub New()

		End Sub
		Private _name As String = ""
		Private _synopsis As String = ""
		Private _description As Collections.ObjectModel.Collection(Of String)
		Private _examples As New Collections.ObjectModel.Collection(Of ParseExample)
		Private _links As New Collections.ObjectModel.Collection(Of String)
		Private _parameters As New Collections.ObjectModel.Collection(Of ParseCmdletParameter)
		Private _snapin As PSSnapInInfo
		Public Property Snapin() As PSSnapInInfo
			Get
				Return _snapin
			End Get
			Set(ByVal value As PSSnapInInfo)
				_snapin = value
			End Set
		End Property
		Private _moduleinfo As PSModuleInfo
		Public Property ModuleInfo() As PSModuleInfo
			Get
				Return _moduleinfo
			End Get
			Set(ByVal value As PSModuleInfo)
				_moduleinfo = value
			End Set
		End Property

		Public Property synopsis() As String
			Get
				Return _synopsis
			End Get
			Set(ByVal value As String)
				_synopsis = value
			End Set
		End Property

		Public Property parameters() As Collections.ObjectModel.Collection(Of ParseCmdletParameter)
			Get
				Return _parameters
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of ParseCmdletParameter))
				_parameters = value
			End Set
		End Property

		Public Property links() As Collections.ObjectModel.Collection(Of String)
			Get
				Return _links
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of String))
				_links = value
			End Set
		End Property

		Public Property examples() As Collections.ObjectModel.Collection(Of ParseExample)
			Get
				Return _examples
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of ParseExample))
				_examples = value
			End Set
		End Property

		Public Property description() As Collections.ObjectModel.Collection(Of String)
			Get
				Return _description
			End Get
			Set(ByVal value As Collections.ObjectModel.Collection(Of String))
				_description = value
			End Set
		End Property

		Public Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
			End Set
		End Property
	End Class
	Class ExpansionFactory
		Public Enum CompletionStatus
			pipelinefailed	'The Invoke of the pipeline returned Nothing
			incompleteparse 'the pipeline executed correctly but there was no result
			''' <summary>
			''' Set when get-help returned no objects or more than one object.
			''' </summary>
			err
			ok				'the pipeline was executed without any exception and returned a proper result
		End Enum
		Private Shared _cmdletcache As New Dictionary(Of String, ParseCmdletInfo)
		''' <summary>
		''' Delegates to GenerateCmdletInfo and turns pipelinefailed into Nothing; for err or
		''' incompleteparse the generator's result is passed through, which may also be Nothing, so
		''' callers must check status as well as the result.
		''' </summary>
		Friend Shared Function GetCmdletInfo(ByVal name As String, ByRef status As CompletionStatus, Optional ByRef runspace As Runspace = Nothing, Optional ByVal isCmdlet As Boolean = True) As ParseCmdletInfo
			Dim res As ParseCmdletInfo = GenerateCmdletInfo(name, status, runspace, isCmdlet)
			If status = CompletionStatus.pipelinefailed Then Return Nothing
			Return res
		End Function
		''' <summary>
		''' Wraps the value in single quotes and doubles any embedded quote so the script sees one
		''' literal argument, e.g. a'b becomes 'a''b'; Nothing becomes ''.
		''' </summary>
		Private Shared Function QuoteName(ByVal value As String) As String
			Return "'" & If(value, "").Replace("'", "''") & "'"
		End Function
		''' <summary>
		''' Uses the given runspace when there is one, otherwise the main application's silent
		''' executor, for both the help query and the later get-command query.
		''' </summary>
		Friend Shared Function GenerateCmdletInfo(ByVal name As String, ByRef status As CompletionStatus, Optional ByRef runspace As Runspace = Nothing, Optional ByVal isCmdlet As Boolean = True) As ParseCmdletInfo
			Dim res As Collection(Of PSObject) = Nothing
			If runspace Is Nothing Then
				res = _mainapp.ExecuteSilent("get-help " & QuoteName(name) & " -full")
			Else
				res = runspace.CreatePipeline("get-help " & QuoteName(name) & " -full").Invoke()
			End If
			' A Nothing result from the pipeline is reported as pipelinefailed.
			If res Is Nothing Then
				status = CompletionStatus.pipelinefailed
				Return Nothing
			End If
			If res Is Nothing Then
				If _mainapp.ExecuteSilentReturnString("$?") Then
					status = CompletionStatus.err
				Else
					status = CompletionStatus.pipelinefailed
				End If
				Return Nothing
			ElseIf res.Count = 0 Then
				status = CompletionStatus.err
				Return Nothing
			ElseIf res.Count > 1 Then
				status = CompletionStatus.err
				Return Nothing
			End If
			' Any early return below leaves status at incompleteparse; only the end of the method
			' sets ok.
			status = CompletionStatus.incompleteparse
			If res.Count = 0 Then Return Nothing
			Dim o As PSObject = res(0)
			If o Is Nothing Then Return Nothing
			Dim info As New ParseCmdletInfo
			info.name = GetString(o, "name")
			info.description = GetStringCollection(o, "description")
			info.synopsis = GetString(o, "synopsis")
			'examples
			If o.Properties("examples") IsNot Nothing Then
				Dim examples As PSObject = TryCast(o.Properties("examples").Value, PSObject)
				If examples IsNot Nothing Then
					If examples.Properties("example") IsNot Nothing Then
						Try
							' No collection: the value itself is treated as a single example.
							Dim pecoll As ICollection = TryCast(examples.Properties("example").Value, Collections.Generic.ICollection(Of PSObject))
							If pecoll Is Nothing Then
								info.examples.Add(GetExample(examples.Properties("example").Value))
							Else
								For Each pe As PSObject In examples.Properties("example").Value
									info.examples.Add(GetExample(pe))
								Next
							End If
						Catch ex As Exception
							CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
						End Try
					End If
				End If
			End If
			'links
			If o.Properties("relatedlinks") IsNot Nothing Then
				Dim links As PSObject = TryCast(o.Properties("relatedlinks").Value, PSObject)
				If links IsNot Nothing Then
					If links.Properties("navigationlink") IsNot Nothing Then
						Try
							Dim lecoll As ICollection = TryCast(links.Properties("navigationlink").Value, Collections.Generic.ICollection(Of PSObject))
							If lecoll Is Nothing Then
								Dim linktext As String = GetString(links.Properties("navigationlink").Value, "linktext")
								' Exit Try leaves the block without adding a link when the single
								' navigation link has no linktext.
								If linktext Is Nothing Then Exit Try
								info.links.Add(linktext)
							Else
								For Each pe As PSObject In links.Properties("navigationlink").Value
									Dim linktext As String = GetString(pe, "linktext")
									If linktext IsNot Nothing Then
										info.links.Add(linktext)
									End If
								Next
							End If
						Catch ex As Exception
							CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
						End Try
					End If
				End If
			End If
			If o.Properties("parameters") IsNot Nothing Then
				Dim paras As PSObject = TryCast(o.Properties("parameters").Value, PSObject)
				' A parameters value that is not a PSObject ends the method with Nothing and
				' status incompleteparse.
				If paras Is Nothing Then Return Nothing
				If paras.Properties("parameter") IsNot Nothing Then
					Try
						Dim pecoll As ICollection = TryCast(paras.Properties("parameter").Value, Collections.Generic.ICollection(Of PSObject))
						If pecoll Is Nothing Then
							' When the value is not a collection, versions below 3 treat it as one
							' parameter, while version 3 and later still enumerate it.
							If PSVersion.Major < 3 Then
								info.parameters.Add(GetParameter(paras.Properties("parameter").Value))
							Else
								For Each pe As PSObject In paras.Properties("parameter").Value
									info.parameters.Add(GetParameter(pe))
								Next
							End If
						Else
							For Each pe As PSObject In paras.Properties("parameter").Value
								info.parameters.Add(GetParameter(pe))
							Next
						End If
					Catch ex As Exception
						CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
					End Try
				End If
			End If
			' The second lookup uses info.name from the help object rather than the name argument.
			' Cmdlets record their snap-in; everything else is looked up as a function (plus
			' workflow and configuration on version 3 and later) and records its module.
			If isCmdlet Then
				If runspace Is Nothing Then
					res = _mainapp.ExecuteSilent("get-command -commandtype cmdlet " & QuoteName(info.name))
				Else
					res = runspace.CreatePipeline("get-command -commandtype cmdlet " & QuoteName(info.name)).Invoke()
				End If
				If res IsNot Nothing Then
					Try
						' With an empty result res(0) throws; the error is logged, Snapin stays
						' Nothing and the method still ends with ok.
						Dim ci As CmdletInfo = res(0).BaseObject
						info.Snapin = ci.PSSnapIn
					Catch ex As Exception
						CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
					End Try
				End If
			Else
				If runspace Is Nothing Then
					If PSVersion.Major >= 3 Then
						res = _mainapp.ExecuteSilent("get-command -commandtype function,workflow,configuration " & QuoteName(info.name))
					Else
						res = _mainapp.ExecuteSilent("get-command -commandtype function " & QuoteName(info.name))
					End If
				Else
					If PSVersion.Major >= 3 Then
						res = runspace.CreatePipeline("get-command -commandtype function,workflow,configuration " & QuoteName(info.name)).Invoke()
					Else
						res = runspace.CreatePipeline("get-command -commandtype function " & QuoteName(info.name)).Invoke()
					End If
				End If
				If res IsNot Nothing Then
					Try
						Dim ci As FunctionInfo = res(0).BaseObject
						info.ModuleInfo = ci.Module
					Catch ex As Exception
						CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
					End Try
				End If
			End If
			' Reached even when the examples, links, parameters or get-command steps failed and
			' were only logged.
			status = CompletionStatus.ok
			Return info
		End Function
		''' <summary>
		''' Builds one parameter from a help object; a missing position becomes "named" and a
		''' missing required becomes "false", while the other fields may be Nothing.
		''' </summary>
		Friend Shared Function GetParameter(ByVal o As PSObject) As ParseCmdletParameter
			Dim parainfo As New ParseCmdletParameter
			parainfo.Name = GetString(o, "name")
			parainfo.Description = GetStringCollection(o, "description")
			parainfo.acceptPipeline = GetString(o, "pipelineinput")
			parainfo.Position = GetString(o, "position")
			If parainfo.Position Is Nothing Then
				parainfo.Position = "named"
			End If
			parainfo.parametertype = GetString(o, "parametervalue")
			parainfo.required = GetString(o, "required")
			If parainfo.required Is Nothing Then parainfo.required = "false"
			parainfo.globbing = GetString(o, "globbing")
			parainfo.defaultvalue = GetString(o, "defaultvalue")
			' Possible values are gathered into a sorted dictionary keyed by value, handling a
			' single entry or a collection the same way as examples.
			If o.Properties("possiblevalues") IsNot Nothing Then
				Dim pvs As PSObject = o.Properties("possiblevalues").Value
				If pvs.Properties("possiblevalue") IsNot Nothing Then
					Dim pecoll As ICollection = TryCast(pvs.Properties("possiblevalue").Value, Collections.Generic.ICollection(Of PSObject))
					Dim possi As New SortedDictionary(Of String, Collections.ObjectModel.Collection(Of String))
					If pecoll Is Nothing Then
						GetParameterSelection(pvs, possi)
					Else
						For Each pe As PSObject In pvs.Properties("possiblevalue").Value
							GetParameterSelection(pe, possi)
						Next
					End If
					parainfo.possibleValues = possi
				End If
			End If
			Return parainfo
		End Function
		''' <summary>
		''' Entries without a "value" property are skipped; for a repeated value the first
		''' description wins. The dictionary is filled in place.
		''' </summary>
		Private Shared Sub GetParameterSelection(ByVal o As PSObject, ByRef dict As SortedDictionary(Of String, Collection(Of String)))
			If o.Properties("value") Is Nothing Then
				Return
			End If
			Dim val As String = GetString(o, "value")
			If Not dict.ContainsKey(val) Then
				dict.Add(val, GetStringCollection(o, "description"))
			End If
		End Sub
		''' <summary>
		''' Each string is followed by a newline, e.g. {"a","b"} gives "a" newline "b" newline;
		''' Nothing gives "".
		''' </summary>
		Friend Shared Function Collection2String(ByVal coll As Collection(Of String)) As String
			Dim sb As New Text.StringBuilder
			If coll IsNot Nothing Then
				For Each s As String In coll
					sb.AppendLine(s)
				Next
			End If
			Return sb.ToString
		End Function
		''' <summary>
		''' Extracts runnable statements from an example: the introduction text serves as a prompt
		''' prefix, lines are split out of Code, prompts and "&gt;&gt;" continuation markers are
		''' stripped, and lines are joined until the result parses without errors.
		''' </summary>
		Private Shared Function GetExample(ByVal o As PSObject) As ParseExample
			Dim exa As New ParseExample
			Dim newcode As String = ""
			exa.Header = GetString(o, "title")
			exa.Remarks = GetStringCollection(o, "remarks")
			exa.Code = GetString(o, "code")
			' Joining the introduction and removing newlines gives the prefix, e.g. introduction
			' lines {"PS>"} become "PS>" newline, then "PS>".
			exa.Description = Collection2String(GetStringCollection(o, "introduction"))
			If exa.Description IsNot Nothing Then exa.Description = exa.Description.Replace(vbNewLine, "")
			' With no introduction, a "PS>" or "c:\ps>" at the start of the code is taken as the
			' prefix instead.
			If exa.Description = "" AndAlso exa.Code.StartsWith("PS>") Then
				exa.Description = "PS>"
			End If
			If exa.Description = "" AndAlso exa.Code.ToLower.StartsWith("c:\ps>") Then
				exa.Description = "c:\ps>"
			End If

			Dim ignorenext As Boolean = False
			' An empty Description is contained in any string, so an empty prefix also takes this
			' branch and every line then counts as prefixed.
			If exa.Code.Contains(exa.Description) Then
				Dim first As Boolean = True
				newcode = ""
				' Splitting on CR leaves an LF at the start of each following piece, which the
				' next lines remove.
				For Each s As String In exa.Code.Split(ControlChars.Cr)
					If s.StartsWith(vbNewLine) Then s = s.Substring(2)
					If s.StartsWith(ControlChars.Lf) Then s = s.Substring(1)
					If s.StartsWith(ControlChars.Cr) Then s = s.Substring(1)
					If s <> "" Then
						' Until the first accepted line is handled, lines are taken with or
						' without the prefix; after that only prefixed lines are taken, and other
						' lines are dropped.
						If first Then
							first = False
							' A trailing single quote is replaced by a backtick and first is kept
							' True, so the next line is still accepted as a continuation, e.g.
							' "Get-Foo '" becomes "Get-Foo `".
							If s.TrimEnd.EndsWith("'") Then
								s = s.TrimEnd
								s = s.Substring(0, s.Length - 1) & "`"
								first = True
							End If
							If s.StartsWith(exa.Description) Then
								' A leading ">>" continuation prompt is removed unless the
								' previous line ended with a backtick.
								If Not ignorenext AndAlso s.TrimStart.StartsWith(">>") Then
									s = s.TrimStart.Substring(2)
								End If
								' Pieces are joined with a single space unless the text so far
								' already ends in one, e.g. "Get-Foo |" plus "Sort" gives "Get-Foo
								' | Sort".
								If newcode = "" Then
									newcode = s.Substring(exa.Description.Length).Trim
								ElseIf newcode.EndsWith(" ") Then
									newcode += s.Substring(exa.Description.Length).Trim
								Else
									newcode = newcode & " " & s.Substring(exa.Description.Length).Trim
								End If
								' A statement with parse errors stays in newcode and absorbs the
								' next lines; text still incomplete after the last line is never
								' added to Codelines.
								If isComplete(newcode) Then
									exa.Codelines.Add(newcode)
									newcode = ""
								End If
							Else
								If Not ignorenext AndAlso s.TrimStart.StartsWith(">>") Then
									s = s.TrimStart.Substring(2)
								End If
								If newcode = "" Then
									newcode = s.Trim
								ElseIf newcode.EndsWith(" ") Then
									newcode += s.Trim
								Else
									newcode = newcode & " " & s.Trim
								End If
								If isComplete(newcode) Then
									exa.Codelines.Add(newcode)
									newcode = ""
								End If
							End If
						Else
							' After the first line, lines without the prefix fall through here and
							' are skipped.
							If s.StartsWith(exa.Description) Then
								If s.TrimEnd.EndsWith("'") Then
									s = s.TrimEnd
									s = s.Substring(0, s.Length - 1) & "`"
									first = True
								End If
								If Not ignorenext AndAlso s.TrimStart.StartsWith(">>") Then
									s = s.TrimStart.Substring(2)
								End If
								If newcode = "" Then
									newcode = s.Substring(exa.Description.Length).Trim
								ElseIf newcode.EndsWith(" ") Then
									newcode += s.Substring(exa.Description.Length).Trim
								Else
									newcode = newcode & " " & s.Substring(exa.Description.Length).Trim
								End If
								If isComplete(newcode) Then
									exa.Codelines.Add(newcode)
									newcode = ""
								End If
							End If
						End If
					End If
					' ignorenext records whether the line just handled ended in a backtick, which
					' suppresses ">>" stripping on the next line.
					If s.Trim.EndsWith("`") Then
						ignorenext = True
					Else
						ignorenext = False
					End If
				Next
			Else
				' Prefix not found in the code: each non-empty line is used, with a leading
				' "c:\ps>" removed case-insensitively (six characters).
				newcode = ""
				For Each s As String In exa.Code.Split(ControlChars.Cr)
					If s.StartsWith(vbNewLine) Then s = s.Substring(2)
					If s.StartsWith(ControlChars.Lf) Then s = s.Substring(1)
					If s.StartsWith(ControlChars.Cr) Then s = s.Substring(1)
					If s.ToLower.StartsWith("c:\ps>") Then s = s.Substring(6)

					If s <> "" Then
						If Not ignorenext AndAlso s.TrimStart.StartsWith(">>") Then
							s = s.TrimStart.Substring(2)
						End If
						If newcode = "" Then
							newcode = s.Trim
						ElseIf newcode.EndsWith(" ") Then
							newcode += s.Trim
						Else
							newcode = newcode & " " & s.Trim
						End If
						If isComplete(newcode) Then
							exa.Codelines.Add(newcode)
							newcode = ""
						End If
					End If
					If s.Trim.EndsWith("`") Then
						ignorenext = True
					Else
						ignorenext = False
					End If
				Next
			End If
			Return exa
		End Function
		''' <summary>
		''' Code counts as complete when Parser.ParseCode returns Nothing or an empty error list.
		''' </summary>
		Private Shared Function isComplete(ByVal code As String) As Boolean
			Dim errs As Collection(Of PSParseError) = Parser.ParseCode(code)
			If errs Is Nothing Then Return True
			If errs.Count > 0 Then Return False
			Return True
		End Function
		''' <summary>
		''' Returns Nothing for a missing property, and also when reading the value throws, e.g. a
		''' Nothing value, after logging the error.
		''' </summary>
		Friend Shared Function GetString(ByVal o As PSObject, ByVal propname As String) As String
			If o.Properties(propname) Is Nothing Then Return Nothing
			Try
				Return o.Properties(propname).Value.ToString
			Catch ex As Exception
				CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Enumerates the property value as PSObjects and splits each non-empty "text" on CR, so
		''' every line after the first keeps a leading LF. A missing property gives Nothing; on an
		''' exception the lines gathered so far are returned without logging.
		''' </summary>
		Friend Shared Function GetStringCollection(ByVal o As PSObject, ByVal propname As String) As Collections.ObjectModel.Collection(Of String)
			If o.Properties(propname) Is Nothing Then Return Nothing
			Dim res As New Collections.ObjectModel.Collection(Of String)
			Try
				For Each p As PSObject In o.Properties(propname).Value
					If p.Properties("text") IsNot Nothing Then
						Dim t As String = CStr(p.Properties("text").Value)
						If t <> "" Then
							For Each s As String In t.Split(ControlChars.Cr)
								res.Add(s)
							Next
						End If
					End If
				Next
				Return res
			Catch ex As Exception
			End Try
			Return res
		End Function
	End Class

End Namespace
