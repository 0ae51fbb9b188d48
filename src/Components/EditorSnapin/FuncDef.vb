' Builds a description of a callable member for the editor's parameter tips from one of three
' sources: a text definition of a method or property, one parameter of a PowerShell cmdlet, or a
' whole cmdlet. For text definitions, Init parses each overload into a Collection of parameter
' strings and sorts the overloads by parameter count, while _order records each overload's
' original position so Translate can map back. Callers pick an overload with SetOverload or Ensure
' and then read Parameters. The cmdlet constructors read descriptions from the main database
' through DataTable.Select filters built with FilterValue.
Imports PSP.Components.CodeExpansion
Imports TracerX
Imports System.Text
Imports System.Management.Automation


Namespace Components.EditorSnapin
''' <summary>
''' Strore to collect parameter definitions
''' </summary>
''' <remarks></remarks>
Friend Class FuncDef
    Inherits System.Object
    Private _definition As String = ""
    Private _name As String = ""
	''' <summary>
	''' One entry per stored overload, each a Collection of trimmed parameter strings, ordered by
	''' parameter count; a property gets a single Nothing entry instead.
	''' </summary>
	Private _parameters As New ArrayList
    Private _returntype As String = ""
    ''' <summary>
    ''' Highest selectable overload index, so the overload count minus one; for a cmdlet it is the
    ''' parameter set count minus one.
    ''' </summary>
    Private _overload As Integer
    ''' <summary>
    ''' Index into _parameters that Parameters reads; SetOverload keeps it within 0 to _overload.
    ''' </summary>
    Private _curoverload As Integer
    Private _typ As String = ""
    Private _mio As cMemberInfo
    Private _caretOffset, _inputOffset, _linelength As Integer
	Private _source As MethodOrigin
	Private _guid As String
	Private _parname As String = ""
	Private _pardesc As String = ""
    Private _type As String = ""
    Private _parameterinfo As CommandParameterInfo
    Private _cinfo As CmdletInfo
    ''' <summary>
    ''' Maps a 1-based position in _parameters to that overload's original index in the definition;
    ''' only Init fills it.
    ''' </summary>
    Private _order As New Generic.Dictionary(Of Integer, Integer)


    Friend ReadOnly Property ParameterInfo() As CommandParameterInfo
        Get
            Return _parameterinfo
        End Get
    End Property

    Friend ReadOnly Property CmdletInfo() As CmdletInfo
        Get
            Return _cinfo
        End Get
    End Property
    Friend ReadOnly Property ParameterType() As String
		Get
			Return _type
		End Get
	End Property
	Friend ReadOnly Property ParameterName() As String
		Get
			Return _parname
		End Get
	End Property
	Friend ReadOnly Property ParameterDescription() As String
		Get
			Return _pardesc
		End Get
	End Property
	Friend ReadOnly Property Definition() As String
        Get
            Return _definition
        End Get
    End Property
	Friend ReadOnly Property Source() As MethodOrigin
		Get
			Return _source
		End Get
	End Property
	Friend ReadOnly Property [GUID]() As String
		Get
			Return _guid
		End Get
	End Property
    Friend ReadOnly Property LineLength() As Integer
        Get
            Return _linelength
        End Get
    End Property
    Friend ReadOnly Property InputOffset() As Integer
        Get
            Return _inputOffset
        End Get
    End Property
    Friend ReadOnly Property CaretOffset() As Integer
        Get
            Return _caretOffset
        End Get
    End Property
	Friend ReadOnly Property MemberInfo() As cMemberInfo
		Get
			Return _mio
		End Get
	End Property

    Friend ReadOnly Property ReturnType() As String
        Get
            Return _returntype
        End Get
    End Property

    Friend ReadOnly Property MemberType() As String
        Get
            Return _typ
        End Get
    End Property
    Friend ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
    Friend ReadOnly Property Parameters() As Collection
        Get
            ' Needs an entry at _curoverload to exist; for a property that entry is Nothing.
            Return CType(_parameters(_curoverload), Collection)
        End Get
    End Property

    Friend ReadOnly Property Overload() As Integer
        Get
            Return _overload
        End Get
    End Property

    ''' <summary>
    ''' Clamps the index, e.g. with _overload = 2, -1 becomes 0 and 5 becomes 2.
    ''' </summary>
    Friend Sub SetOverload(ByVal index As Integer)
		If index < 0 Then index = 0
		If index > _overload Then index = _overload
		_curoverload = index
	End Sub
	''' <summary>
	''' Picks an overload that can take the given number of parameters. An index past the end yields
	''' the last overload, and a Nothing entry or an overload that is already wide enough keeps
	''' index. Otherwise the first overload with at least that many parameters wins. If none does,
	''' the loop ends without Return, so the function yields 0. An empty list makes the indexing
	''' throw, so index comes back from Catch.
	''' </summary>
	Friend Function Ensure(ByVal index As Integer, ByVal parameters As Integer) As Integer
		Try
			'make sure the _parameters array contains at least 1 overload with the required
			'number of parameters
			If _parameters.Count > 0 AndAlso index >= _parameters.Count Then Return _parameters.Count - 1
			If _parameters(index) Is Nothing Then Return index
			If CType(_parameters(index), Collection).Count >= parameters Then Return index
			For i As Integer = 0 To _parameters.Count - 1
				If CType(_parameters(i), Collection).Count >= parameters Then Return i
			Next
		Catch ex As Exception
			Return index
		End Try
	End Function
    Friend Sub New(ByVal definition As String, ByVal typ As String, ByVal mio As cMemberInfo, ByVal caretoffset As Integer, ByVal inputoffset As Integer, ByVal linelength As Integer, ByVal source As MethodOrigin, ByVal guid As String)
        _caretOffset = caretoffset
        _inputOffset = inputoffset
        _linelength = linelength
        _source = source
        _guid = guid
        Init(definition, typ, mio)
    End Sub
	Friend Sub New(ByVal definition As String, ByVal typ As String, ByVal mio As cMemberInfo)
		Init(definition, typ, mio)
	End Sub
	''' <summary>
	''' Describes one cmdlet parameter: its type name (left empty for enum types), the cmdlet's
	''' definition text and a help description from the database, shortened for display; _parameters
	''' and _order stay empty here.
	''' </summary>
	Friend Sub New(ByVal t As CommandParameterInfo, ByVal cInfo As CmdletInfo, ByVal typ As String, ByVal parname As String, ByVal caretoffset As Integer, ByVal inputoffset As Integer, ByVal linelength As Integer, ByVal source As MethodOrigin)
		_parameterinfo = t
		_caretOffset = caretoffset
		_inputOffset = inputoffset
		_linelength = linelength
		_source = source
		_definition = cInfo.Definition
		_parname = parname
		If Not t.ParameterType.IsEnum Then
			_type = t.ParameterType.FullName
		End If
		_name = cInfo.Name
		' A command from a snap-in is found in Cmdlets by snap-in name, any other in
		' ModuleCommands by module name; the first matching row's GUID then keys CmdletParameters.
		Dim ds As DataSet = Database.GetMainDatabase
		Dim cmdGuid As String
		Dim rows() As DataRow
		If Not cInfo.PSSnapIn Is Nothing Then
			rows = ds.Tables("Cmdlets").Select("name='" & FilterValue(cInfo.Name) & "' and snapin='" & FilterValue(cInfo.PSSnapIn.Name) & "'")
		Else
			rows = ds.Tables("ModuleCommands").Select("name='" & FilterValue(cInfo.Name) & "' and module='" & FilterValue(cInfo.ModuleName) & "'")
		End If
		If rows.Length > 0 Then
			cmdGuid = CStr(rows(0)("GUID"))
			Try
				rows = ds.Tables("CmdletParameters").Select("guid='" & FilterValue(cmdGuid) & "' and name='" & FilterValue(parname) & "'")
				If rows.Length > 0 Then
					_pardesc = rows(0)("description").ToString
					' Wrapping comes first so the CrLf breaks that ShortenTip inserts turn into
					' <br/> through the next two replacements.
					_pardesc = ShortenTip(_pardesc, 150)
					_pardesc = _pardesc.Replace(ControlChars.Lf, "<br/>")
					_pardesc = _pardesc.Replace(ControlChars.Cr, "")
					' Each pass halves every run of breaks, so four passes collapse up to sixteen
					' consecutive <br/> into one.
					_pardesc = _pardesc.Replace("<br/><br/>", "<br/>")
					_pardesc = _pardesc.Replace("<br/><br/>", "<br/>")
					_pardesc = _pardesc.Replace("<br/><br/>", "<br/>")
					_pardesc = _pardesc.Replace("<br/><br/>", "<br/>")
					' Five is the length of <br/>.
					If _pardesc.EndsWith("<br/>") Then _pardesc = _pardesc.Substring(0, _pardesc.Length - 5)
				Else
					_pardesc = ""
				End If
			Catch ex As Exception
				CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
			End Try
		End If
	End Sub
	''' <summary>
	''' Describes a whole cmdlet: the overload count comes from its parameter sets, and Definition
	''' holds the database Description rather than the cmdlet's own definition.
	''' </summary>
	Friend Sub New(ByVal cInfo As CmdletInfo, ByVal caretoffset As Integer, ByVal inputoffset As Integer, ByVal linelength As Integer)
		_caretOffset = caretoffset
		_inputOffset = inputoffset
		_linelength = linelength
		_source = MethodOrigin.CmdletDefinition
        _cinfo = cInfo
        _overload = cInfo.ParameterSets.Count - 1
		_name = cInfo.Name
        Dim ds As DataSet = Database.GetMainDatabase
        Dim rows() As DataRow
        If Not cInfo.PSSnapIn Is Nothing Then
			rows = ds.Tables("Cmdlets").Select("name='" & FilterValue(cInfo.Name) & "' and snapin='" & FilterValue(cInfo.PSSnapIn.Name) & "'")
		Else
			rows = ds.Tables("ModuleCommands").Select("name='" & FilterValue(cInfo.Name) & "' and module='" & FilterValue(cInfo.ModuleName) & "'")
        End If
		If rows.Length > 0 Then
			Try
				' CStr fails on a DBNull description; the error is logged and Definition stays
				' empty.
				_definition = CStr(rows(0)("Description"))
			Catch ex As Exception
				CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
			End Try
		End If
	End Sub
	''' <summary>
	''' Doubles single quotes so a value stays a literal inside a DataTable.Select filter, e.g. a'b
	''' becomes a''b.
	''' </summary>
	Private Shared Function FilterValue(ByVal value As String) As String
		'quotes inside a filter value must be doubled
		If value Is Nothing Then Return value
		Return value.Replace("'", "''")
	End Function
	''' <summary>
	''' Word-wraps text: once more than limit characters follow the last line feed or inserted
	''' break, the next space gets a CrLf after it. With limit 150, a 200-character line breaks
	''' after the first space past character 150.
	''' </summary>
	Private Shared Function ShortenTip(ByVal text As String, ByVal limit As Integer) As String
		Dim chr As Char
		Dim piece As String
		Dim sb As New StringBuilder
		Dim linelen As Integer 'the length from the last linebreak (space)
		'First, break on words
		linelen = 0
		For i As Integer = 0 To text.Length - 1
			chr = CChar(text.Substring(i, 1))
			piece = chr
			sb.Append(chr)
			linelen += 1
			If piece = ControlChars.Lf Then linelen = 0
			If piece = " " And linelen > limit Then
				linelen = 0
				sb.Append(ControlChars.CrLf)
			End If
		Next
		Return sb.ToString
	End Function

	''' <summary>
	''' Takes a zero-based position in _parameters and returns that overload's original index in the
	''' definition. When the key is missing, as for properties and cmdlets, it logs the error and
	''' returns -1.
	''' </summary>
	Friend Function Translate(ByVal id As Integer) As Integer
		'translates the id assigned by the UI to the id in the definitions
		Try
			' The keys are 1-based because they came from _parameters.Count after each Add.
			Return _order(id + 1)
		Catch ex As Exception
			CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
		End Try
		Return -1
	End Function

	Private Sub Init(ByVal definition As String, ByVal typ As String, ByVal mio As cMemberInfo)
		_typ = typ
        _definition = definition
		_mio = mio
		' A property has no overloads: its name is the second word, or the third after static,
		' e.g. "static int Count" gives Count.
		If typ = "Property" Then
			_parameters.Add(Nothing)
			Try
				Dim parts() As String = definition.Split(CChar(" "))
				If parts(0).ToLower = "static" Then
					_name = parts(2)
				Else
					_name = parts(1)
				End If
			Catch ex As Exception
				CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
			End Try
		Else
			' Each item is expected to look like "returnType name(args)", optionally with a
			' leading static.
			Dim method() As String = TypeLib.SplitDefinitions(definition)
			Dim values As New Generic.SortedList(Of Integer, Collection)
			Dim ndx As Integer
			Dim pos As New Generic.SortedList(Of Integer, Integer)
			_overload = method.Length - 1 'set the maximum number of overloads

            Dim i As Integer = 0
            For Each item As String In method
				Dim pars As String() 'array containing all the parameters PLUS the name of the method!
                Dim vars As String() 'array containing function name and list of parameters
                Dim cwords As String() 'array containing the words of the function name
                Dim v As New Collection ' collection holding the params of one overload

                vars = item.Split(CChar("("))
                ' An item without a parenthesis or a return type stops parsing, and only the
                ' overloads stored so far are kept.
                If vars.Length < 2 Then Exit For
                cwords = vars(0).Split(CChar(" "))
                If cwords.Length < 2 Then Exit For

				If cwords(0).ToLower = "static" Then
					' Every overload overwrites the return type and name, so the last parsed one
					' wins.
					_returntype = cwords(1).Trim
					_name = cwords(2).Trim
				Else
					_returntype = cwords(0).Trim
                    _name = cwords(1).Trim
                End If

                ' Drops the closing parenthesis, so "()" leaves an empty list and no parameters.
                Dim argList As String = vars(1).Substring(0, vars(1).Length - 1)
                If argList.Length > 0 Then
                    pars = argList.Split(CChar(","))
                    If argList <> ")" Then
                        For Each s As String In pars
                            v.Add(s.Trim)
                        Next
                    End If
                End If

                ' The sort key is the parameter count times 100, bumped past existing keys so
                ' overloads with equal counts keep their original order. E.g. (int a, int b), ()
                ' and (string s, int x) get keys 200, 0 and 201, so _parameters becomes [(),
                ' (a,b), (s,x)] and _order {1:1, 2:0, 3:2}.
                ndx = v.Count * 100
                Do Until Not values.ContainsKey(ndx)
                    ndx += 1
                Loop
                values.Add(ndx, v)
                pos.Add(ndx, i)
                i += 1
            Next
            ' SortedList enumerates its keys in ascending order, and that fixes the stored order.
            For Each key As Integer In values.Keys
                _parameters.Add(values(key))
                _order.Add(_parameters.Count, pos(key))
            Next
            _overload = _parameters.Count - 1 'only the overloads actually stored can be selected
        End If
    End Sub

    Friend Enum MethodOrigin
        COM
        NET
        Cmdlet
        CmdletDefinition
    End Enum
End Class
End Namespace
