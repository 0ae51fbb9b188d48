' Stand-in for the PowerShell engine: turns the values pwsh sends back into PSObjects (known engine
' types become the objects of this library), sends the program's values to pwsh, and answers the
' host calls and object calls pwsh makes.
Imports System.Dynamic
Imports System.Management.Automation.Host
Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.PowerShell.Commands
Imports PspWire

Namespace System.Management.Automation

    ''' <summary>The base object of an object that came from pwsh as properties only.</summary>
    Friend NotInheritable Class DeserializedObject
        Inherits DynamicObject
        Private _owner As PSObject
        Friend Sub New(ByVal owner As PSObject)
            _owner = owner
        End Sub
        Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
            Dim p As PSPropertyInfo = _owner.Properties(binder.Name)
            If p Is Nothing Then Return False
            result = p.Value
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return _owner.ToString()
        End Function
    End Class

    ''' <summary>A type pwsh named that need not exist here: it keeps its name.</summary>
    Friend NotInheritable Class NamedType
        Inherits TypeDelegator
        Private _fullName As String
        Friend Sub New(ByVal fullName As String)
            ' Every member except FullName, Name, Namespace and ToString is forwarded by
            ' TypeDelegator to System.Object. So IsEnum, BaseType, GetProperties and the rest
            ' describe Object, not the type pwsh named, unlike a real Type of that name.
            MyBase.New(GetType(Object))
            _fullName = fullName
        End Sub
        Public Overrides ReadOnly Property FullName() As String
            Get
                Return _fullName
            End Get
        End Property
        Public Overrides ReadOnly Property Name() As String
            Get
                Dim n As String = _fullName
                ' For a generic name, the backward search for the dot starts at the first "[", so
                ' the type arguments stay in the result.
                ' "System.Collections.Generic.List`1[[System.Int32]]" gives
                ' "List`1[[System.Int32]]", while Type.Name on the real type gives "List`1".
                Dim i As Integer = n.LastIndexOf("."c, If(n.IndexOf("["c) >= 0, n.IndexOf("["c), n.Length - 1))
                Return If(i >= 0, n.Substring(i + 1), n)
            End Get
        End Property
        Public Overrides ReadOnly Property [Namespace]() As String
            Get
                ' The last dot is searched over the whole name, type arguments included. So
                ' "System.Collections.Generic.List`1[[System.Int32]]" gives
                ' "System.Collections.Generic.List`1[[System" rather than the
                ' "System.Collections.Generic" that Type.Namespace gives. A name with no dot gives
                ' an empty string here, where Type.Namespace gives Nothing.
                Dim i As Integer = _fullName.LastIndexOf("."c)
                Return If(i >= 0, _fullName.Substring(0, i), "")
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _fullName
        End Function
    End Class

    Partial Friend Class PwshSession

#Region "From pwsh"
        ''' <summary>The engine types pwsh objects are rebuilt as, by the type names pwsh gives.</summary>
        Private Shared ReadOnly Known As New Dictionary(Of String, Type) From {
            {"System.Management.Automation.InvocationInfo", GetType(InvocationInfo)},
            {"System.Management.Automation.CmdletInfo", GetType(CmdletInfo)},
            {"System.Management.Automation.FunctionInfo", GetType(FunctionInfo)},
            {"System.Management.Automation.AliasInfo", GetType(AliasInfo)},
            {"System.Management.Automation.CommandInfo", GetType(OtherCommandInfo)},
            {"System.Management.Automation.CommandParameterSetInfo", GetType(CommandParameterSetInfo)},
            {"System.Management.Automation.CommandParameterInfo", GetType(CommandParameterInfo)},
            {"System.Management.Automation.PSModuleInfo", GetType(PSModuleInfo)},
            {"System.Management.Automation.PSSnapInInfo", GetType(PSSnapInInfo)},
            {"System.Management.Automation.ProviderInfo", GetType(ProviderInfo)},
            {"System.Management.Automation.LineBreakpoint", GetType(LineBreakpoint)},
            {"System.Management.Automation.CommandBreakpoint", GetType(CommandBreakpoint)},
            {"System.Management.Automation.VariableBreakpoint", GetType(VariableBreakpoint)},
            {"System.Management.Automation.CallStackFrame", GetType(CallStackFrame)},
            {"System.Management.Automation.CommandCompletion", GetType(CommandCompletion)},
            {"System.Management.Automation.Signature", GetType(Signature)},
            {"System.Management.Automation.PSVariable", GetType(PSVariable)},
            {"System.Management.Automation.PSToken", GetType(PSToken)},
            {"Microsoft.PowerShell.Commands.HistoryInfo", GetType(HistoryInfo)}}

        ''' <summary>An output or error object of a pipeline, wrapped as the engine hands it out.</summary>
        Friend Function ToPSObject(ByVal node As XElement) As PSObject
            Dim props As List(Of PSNoteProperty) = Nothing
            Dim value As Object = Decode(node, props)
            If value Is Nothing Then Return Nothing
            If TypeOf value Is PSObject Then Return CType(value, PSObject)
            If props Is Nothing Then Return New PSObject(value)
            Return Wrap(value, node, props)
        End Function

        Private Shared Function Wrap(ByVal value As Object, ByVal node As XElement, ByVal props As List(Of PSNoteProperty)) As PSObject
            Dim pso As New PSObject(value, False)
            For Each t As XElement In node.Elements("t")
                pso.TypeNames.Add(t.Value)
            Next
            For Each p As PSNoteProperty In props
                pso.AddProperty(p)
            Next
            pso._toString = CStr(node.Attribute("s"))
            Return pso
        End Function

        Friend Function FromNode(ByVal node As XElement) As Object
            Return Decode(node, Nothing)
        End Function

        ''' <summary>A value from pwsh; for an object, props returns its properties.</summary>
        Private Function Decode(ByVal node As XElement, ByRef props As List(Of PSNoteProperty)) As Object
            props = Nothing
            If node Is Nothing Then Return Nothing
            Select Case node.Name.LocalName
                Case "n"
                    Return Nothing
                Case "v"
                    Return Wire.ParsePrimitive(CStr(node.Attribute("t")), node.Value)
                Case "sb"
                    Return ScriptBlock.FromText(node.Value)
                Case "c"
                    Return New PSCredential(CStr(node.Attribute("u")), ToSecure(node.Value))
                Case "ss"
                    Return ToSecure(node.Value)
                Case "h"
                    SyncLock _handles
                        Dim o As Object = Nothing
                        _handles.TryGetValue(CInt(node.Attribute("id")), o)
                        Return o
                    End SyncLock
            End Select

            Dim names As List(Of String) = node.Elements("t").Select(Function(t) t.Value).ToList()
            Dim text As String = CStr(node.Attribute("s"))
            If node.Attribute("e") IsNot Nothing Then
                Dim enumType As Type = If(names.Count = 0, Nothing, FindType(names(0)))
                If enumType IsNot Nothing AndAlso enumType.IsEnum Then Return [Enum].ToObject(enumType, CLng(node.Attribute("e")))
                Return text
            End If
            If node.Element("x") IsNot Nothing Then Return New Security.Cryptography.X509Certificates.X509Certificate2(System.Convert.FromBase64String(node.Element("x").Value))
            If names.Contains("System.Type") Then Return New NamedType(text)
            If node.Elements("e").Any() OrElse names.Contains("System.Collections.Hashtable") Then
                Dim table As New Hashtable(StringComparer.OrdinalIgnoreCase)
                For Each e As XElement In node.Elements("e")
                    Dim k As Object = FromNode(e.Elements().First())
                    If k IsNot Nothing Then table(k) = FromNode(e.Elements().Skip(1).First())
                Next
                Return table
            End If
            If node.Elements("i").Any() OrElse (Not node.Elements("p").Any() AndAlso names.Any(Function(n) n = "System.Array" OrElse n.StartsWith("System.Collections."))) Then
                Dim items As List(Of Object) = node.Elements("i").Select(Function(i) FromNode(i.Elements().FirstOrDefault())).ToList()
                If items.Count > 0 AndAlso items.All(Function(i) i Is Nothing OrElse TypeOf i Is PSObject) Then Return items.Cast(Of PSObject).ToArray()
                Return items.ToArray()
            End If

            props = New List(Of PSNoteProperty)
            For Each p As XElement In node.Elements("p")
                props.Add(New PSNoteProperty(CStr(p.Attribute("n")), FromNode(p.Elements().FirstOrDefault()), CType(CInt(p.Attribute("m")), PSMemberTypes), Nothing))
            Next
            Dim rebuilt As Object = Rebuild(names, text, props)
            If rebuilt IsNot Nothing Then Return rebuilt
            Dim pso As PSObject = Wrap(Nothing, node, props)
            pso.SetBase(New DeserializedObject(pso))
            props = Nothing
            Return pso
        End Function

        Private Shared Function FindType(ByVal name As String) As Type
            Dim t As Type = GetType(PwshSession).Assembly.GetType(name)
            If t Is Nothing Then t = Type.GetType(name)
            If t Is Nothing Then t = GetType(Uri).Assembly.GetType(name)
            Return t
        End Function

        Private Shared Function Prop(ByVal props As List(Of PSNoteProperty), ByVal name As String) As Object
            For Each p As PSNoteProperty In props
                If String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) Then Return p.Value
            Next
            Return Nothing
        End Function

        ''' <summary>An engine object of this library for the known type names, else Nothing.</summary>
        Private Shared Function Rebuild(ByVal names As List(Of String), ByVal text As String, ByVal props As List(Of PSNoteProperty)) As Object
            If names.Contains("System.Management.Automation.ErrorRecord") Then Return RebuildErrorRecord(text, props)
            If names.Contains("System.Exception") Then Return RebuildException(names, text, props)
            If names.Contains("System.Management.Automation.ErrorCategoryInfo") Then
                Dim info As New ErrorCategoryInfo(ErrorCategory.NotSpecified)
                Fill(info, props)
                Return info
            End If
            If names.Contains("System.Management.Automation.CompletionResult") Then
                Return New CompletionResult(CStr(Prop(props, "CompletionText")), CStr(Prop(props, "ListItemText")), CType(Convert(Prop(props, "ResultType"), GetType(CompletionResultType)), CompletionResultType), CStr(Prop(props, "ToolTip")))
            End If
            If names.Contains("System.Management.Automation.PSParseError") Then Return New PSParseError(TryCast(Prop(props, "Token"), PSToken), CStr(Prop(props, "Message")))
            If names.Contains("Microsoft.PowerShell.Commands.MemberDefinition") Then
                Return New MemberDefinition(CStr(Prop(props, "TypeName")), CStr(Prop(props, "Name")), CType(Convert(Prop(props, "MemberType"), GetType(PSMemberTypes)), PSMemberTypes), CStr(Prop(props, "Definition")))
            End If
            If names.Contains("System.Management.Automation.PSCredential") Then Return Nothing
            For Each n As String In names
                Dim t As Type = Nothing
                If Known.TryGetValue(n, t) Then
                    Dim obj As Object = Activator.CreateInstance(t, True)
                    Fill(obj, props)
                    Return obj
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function RebuildErrorRecord(ByVal text As String, ByVal props As List(Of PSNoteProperty)) As ErrorRecord
            Dim ex As Exception = TryCast(Prop(props, "Exception"), Exception)
            If ex Is Nothing Then ex = New RuntimeException(text)
            Dim info As ErrorCategoryInfo = TryCast(Prop(props, "CategoryInfo"), ErrorCategoryInfo)
            Dim er As New ErrorRecord(ex, CStr(Prop(props, "FullyQualifiedErrorId")), If(info Is Nothing, ErrorCategory.NotSpecified, info.Category), Prop(props, "TargetObject"))
            If info IsNot Nothing Then er.SetCategoryInfo(info)
            er.InvocationInfo = TryCast(Prop(props, "InvocationInfo"), InvocationInfo)
            er._toString = text
            If TypeOf ex Is RuntimeException AndAlso Not CType(ex, RuntimeException).HasErrorRecord Then CType(ex, RuntimeException).SetErrorRecord(er)
            Return er
        End Function

        Private Shared Function RebuildException(ByVal names As List(Of String), ByVal text As String, ByVal props As List(Of PSNoteProperty)) As Exception
            Dim message As String = If(CStr(Prop(props, "Message")), text)
            Dim inner As Exception = TryCast(Prop(props, "InnerException"), Exception)
            Dim ex As Exception = Nothing
            If names.Contains("System.Management.Automation.IncompleteParseException") Then
                ex = New IncompleteParseException(message, inner)
            ElseIf names.Contains("System.Management.Automation.ParseException") Then
                ex = New ParseException(message, inner)
            ElseIf names.Contains("System.Management.Automation.PipelineStoppedException") Then
                ex = New PipelineStoppedException(message)
            ElseIf names.Contains("System.Management.Automation.RuntimeException") Then
                ex = New RuntimeException(message, inner)
            Else
                For Each n As String In names
                    Dim t As Type = FindType(n)
                    If t IsNot Nothing AndAlso GetType(Exception).IsAssignableFrom(t) Then
                        Try
                            ex = CType(Activator.CreateInstance(t, message, inner), Exception)
                        Catch e As Exception
                            Try
                                ex = CType(Activator.CreateInstance(t, message), Exception)
                            Catch e2 As Exception
                            End Try
                        End Try
                        If ex IsNot Nothing Then Exit For
                    End If
                Next
                If ex Is Nothing Then ex = New RuntimeException(message, inner)
            End If
            Dim er As ErrorRecord = TryCast(Prop(props, "ErrorRecord"), ErrorRecord)
            If er IsNot Nothing AndAlso TypeOf ex Is RuntimeException Then
                er.SetException(ex)
                CType(ex, RuntimeException).SetErrorRecord(er)
            End If
            Return ex
        End Function

        ''' <summary>Sets the object's properties from pwsh's properties of the same names.</summary>
        Private Shared Sub Fill(ByVal obj As Object, ByVal props As List(Of PSNoteProperty))
            Dim t As Type = obj.GetType()
            For Each p As PSNoteProperty In props
                Dim pi As PropertyInfo = t.GetProperty(p.Name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If pi Is Nothing OrElse Not pi.CanWrite OrElse p.Value Is Nothing Then Continue For
                Dim v As Object = Convert(p.Value, pi.PropertyType)
                If v IsNot Nothing Then
                    Try
                        pi.SetValue(obj, v, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>The value as the given type, or Nothing when it does not fit.</summary>
        Private Shared Function Convert(ByVal value As Object, ByVal target As Type) As Object
            If value Is Nothing Then Return Nothing
            If target.IsInstanceOfType(value) Then Return value
            If TypeOf value Is PSObject Then
                Dim b As Object = CType(value, PSObject).BaseObject
                If Not TypeOf b Is DeserializedObject Then Return Convert(b, target)
            End If
            Try
                If target.IsEnum Then
                    If TypeOf value Is String Then Return [Enum].Parse(target, CStr(value), True)
                    If value.GetType().IsEnum Then Return [Enum].Parse(target, value.ToString(), True)
                    Return [Enum].ToObject(target, value)
                End If
                If target Is GetType(String) Then Return value.ToString()
                If target Is GetType(Version) Then Return New Version(value.ToString())
                If target Is GetType(Type) Then Return New NamedType(value.ToString())
                If target.IsGenericType AndAlso TypeOf value Is IEnumerable Then
                    Dim itemType As Type = target.GetGenericArguments()(0)
                    Dim list As IList = CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(itemType)), IList)
                    For Each item As Object In CType(value, IEnumerable)
                        Dim v As Object = Convert(item, itemType)
                        If v IsNot Nothing Then list.Add(v)
                    Next
                    If target.IsAssignableFrom(list.GetType()) Then Return list
                    Return Activator.CreateInstance(target, list)
                End If
                If TypeOf value Is IConvertible AndAlso (target.IsPrimitive OrElse target Is GetType(Decimal) OrElse target Is GetType(DateTime)) Then
                    Return System.Convert.ChangeType(value, target, Globalization.CultureInfo.InvariantCulture)
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Private Shared Function ToSecure(ByVal text As String) As Security.SecureString
            Dim s As New Security.SecureString()
            For Each ch As Char In If(text, "")
                s.AppendChar(ch)
            Next
            s.MakeReadOnly()
            Return s
        End Function
#End Region

#Region "To pwsh"
        ''' <summary>A value of the program for pwsh. Objects other than data go as handles, whose members pwsh calls back.</summary>
        Friend Function ToNode(ByVal value As Object, ByVal depth As Integer) As XElement
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return New XElement("n")
            If TypeOf value Is PSObject Then
                Dim pso As PSObject = CType(value, PSObject)
                Dim b As Object = pso.BaseObject
                If Not (TypeOf b Is DeserializedObject OrElse TypeOf b Is PSCustomObject) Then Return ToNode(b, depth)
                Dim o As New XElement("o", New XAttribute("s", pso.ToString()))
                For Each t As String In pso.TypeNames
                    o.Add(New XElement("t", t))
                Next
                For Each p As PSPropertyInfo In pso.Properties
                    o.Add(New XElement("p", New XAttribute("n", p.Name), New XAttribute("m", CInt(p.MemberType)), If(depth > 0, ToNode(p.Value, depth - 1), New XElement("n"))))
                Next
                Return o
            End If
            If Wire.PrimitiveType(value) IsNot Nothing Then Return Wire.PrimitiveNode(value)
            If value.GetType().IsEnum Then Return Wire.PrimitiveNode(value.ToString())
            If TypeOf value Is SwitchParameter Then Return Wire.PrimitiveNode(CType(value, SwitchParameter).IsPresent)
            If TypeOf value Is ScriptBlock Then Return New XElement("sb", value.ToString())
            If TypeOf value Is PSCredential Then
                Dim cred As PSCredential = CType(value, PSCredential)
                Return New XElement("c", New XAttribute("u", If(cred.UserName, "")), If(cred.Password Is Nothing, "", New Net.NetworkCredential("", cred.Password).Password))
            End If
            If TypeOf value Is Security.SecureString Then Return New XElement("ss", New Net.NetworkCredential("", CType(value, Security.SecureString)).Password)
            If TypeOf value Is IDictionary Then
                Dim o As New XElement("o", New XElement("t", "System.Collections.Hashtable"))
                For Each de As DictionaryEntry In CType(value, IDictionary)
                    o.Add(New XElement("e", ToNode(de.Key, depth - 1), ToNode(de.Value, depth - 1)))
                Next
                Return o
            End If
            If TypeOf value Is IEnumerable Then
                Dim o As New XElement("o", New XElement("t", "System.Object[]"))
                For Each item As Object In CType(value, IEnumerable)
                    o.Add(New XElement("i", ToNode(item, depth - 1)))
                Next
                Return o
            End If
            Return HandleNode(value)
        End Function

        Private Function HandleNode(ByVal value As Object) As XElement
            Dim id As Integer = -1
            SyncLock _handles
                For Each kv As KeyValuePair(Of Integer, Object) In _handles
                    If Object.ReferenceEquals(kv.Value, value) Then id = kv.Key
                Next
                If id < 0 Then
                    id = _handles.Count + 1
                    _handles(id) = value
                End If
            End SyncLock
            Dim t As Type = value.GetType()
            Dim h As New XElement("h", New XAttribute("id", id), New XAttribute("type", t.FullName))
            For Each p As PropertyInfo In t.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If p.GetIndexParameters().Length = 0 Then h.Add(New XElement("pn", If(p.CanRead, Nothing, New XAttribute("writeonly", "1")), p.Name))
            Next
            For Each f As FieldInfo In t.GetFields(BindingFlags.Public Or BindingFlags.Instance)
                h.Add(New XElement("pn", f.Name))
            Next
            For Each n As String In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance).Where(Function(m) Not m.IsSpecialName).Select(Function(m) m.Name).Distinct()
                h.Add(New XElement("mn", n))
            Next
            Return h
        End Function
#End Region

#Region "Calls from pwsh"
        ''' <summary>A member call pwsh makes on a program object it got as a handle.</summary>
        Private Function ObjectCall(ByVal msg As XElement) As XElement
            Dim target As Object = Nothing
            SyncLock _handles
                _handles.TryGetValue(CInt(msg.Attribute("h")), target)
            End SyncLock
            If target Is Nothing Then Throw New InvalidOperationException("The object is no longer available.")
            Dim name As String = CStr(msg.Attribute("n"))
            Dim args As Object() = msg.Elements().Select(Function(n) Unwrap(FromNode(n))).ToArray()
            Select Case CStr(msg.Attribute("op"))
                Case "get"
                    Return ToNode(CallByName(target, name, CallType.Get), 1)
                Case "set"
                    CallByName(target, name, CallType.Let, args)
                    Return Nothing
                Case Else
                    ToArrayParameters(target, name, args)
                    Return ToNode(CallByName(target, name, CallType.Method, args), 1)
            End Select
        End Function

        ''' <summary>
        ''' As PowerShell's method binder does: a single value given for an array parameter of the
        ''' method (the one with as many parameters as there are arguments) becomes a one-element array.
        ''' </summary>
        Private Shared Sub ToArrayParameters(ByVal target As Object, ByVal name As String, ByVal args As Object())
            Dim m As MethodInfo = target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance).FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters().Length = args.Length)
            If m Is Nothing Then Return
            Dim ps As ParameterInfo() = m.GetParameters()
            For i As Integer = 0 To args.Length - 1
                If ps(i).ParameterType.IsArray AndAlso args(i) IsNot Nothing AndAlso Not TypeOf args(i) Is Array Then
                    Dim a As Array = Array.CreateInstance(ps(i).ParameterType.GetElementType(), 1)
                    a.SetValue(args(i), 0)
                    args(i) = a
                End If
            Next
        End Sub

        Private Shared Function Unwrap(ByVal value As Object) As Object
            If TypeOf value Is PSObject AndAlso Not TypeOf CType(value, PSObject).BaseObject Is DeserializedObject Then Return CType(value, PSObject).BaseObject
            Return value
        End Function

        Private Shared Function Ints(ByVal text As String) As Integer()
            If String.IsNullOrEmpty(text) Then Return New Integer() {0, 0, 0, 0}
            Return text.Split(","c).Select(Function(s) Integer.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function

        Private Shared Function Cell(ByVal text As String) As BufferCell
            Dim v As Integer() = Ints(text)
            Return New BufferCell(ChrW(v(0)), CType(v(1), ConsoleColor), CType(v(2), ConsoleColor), CType(v(3), BufferCellType))
        End Function

        Private Shared Function CellText(ByVal c As BufferCell) As String
            Return AscW(c.Character) & "," & CInt(c.ForegroundColor) & "," & CInt(c.BackgroundColor) & "," & CInt(c.BufferCellType)
        End Function

        Private Shared Function Rect(ByVal text As String) As Rectangle
            Dim v As Integer() = Ints(text)
            Return New Rectangle(v(0), v(1), v(2), v(3))
        End Function

        Private Shared Function Coord(ByVal text As String) As Coordinates
            Dim v As Integer() = Ints(text)
            Return New Coordinates(v(0), v(1))
        End Function

        ''' <summary>A call of pwsh's host, made on the program's own host.</summary>
        Private Function HostCall(ByVal f As String, ByVal args As List(Of XElement)) As XElement
            Dim host As PSHost = _runspace.Host
            If host Is Nothing Then Throw New HostException("The runspace has no host.")
            Dim a As Func(Of Integer, Object) = Function(i) FromNode(args(i))
            Select Case f
                Case "SetShouldExit" : host.SetShouldExit(CInt(a(0))) : Return Nothing
                Case "EnterNestedPrompt" : host.EnterNestedPrompt() : Return Nothing
                Case "ExitNestedPrompt" : host.ExitNestedPrompt() : Return Nothing
                Case "NotifyBeginApplication" : _native += 1 : host.NotifyBeginApplication() : Return Nothing
                Case "NotifyEndApplication" : _native -= 1 : host.NotifyEndApplication() : Return Nothing
                Case "PushRunspace" : PushRunspace(host, args) : Return Nothing
                Case "PopRunspace" : PopRunspace(host) : Return Nothing
            End Select
            Dim ui As PSHostUserInterface = host.UI
            If ui Is Nothing Then Throw New HostException("The host has no user interface.")
            Select Case f
                Case "Write" : ui.Write(CStr(a(0)))
                Case "Write3" : ui.Write(CType(a(0), ConsoleColor), CType(a(1), ConsoleColor), CStr(a(2)))
                Case "WriteLine0" : ui.WriteLine()
                Case "WriteLine" : ui.WriteLine(CStr(a(0)))
                Case "WriteLine3" : ui.WriteLine(CType(a(0), ConsoleColor), CType(a(1), ConsoleColor), CStr(a(2)))
                Case "WriteErrorLine" : ui.WriteErrorLine(CStr(a(0)))
                Case "WriteDebugLine" : ui.WriteDebugLine(CStr(a(0)))
                Case "WriteVerboseLine" : ui.WriteVerboseLine(CStr(a(0)))
                Case "WriteWarningLine" : ui.WriteWarningLine(CStr(a(0)))
                Case "WriteProgress"
                    Dim record As New ProgressRecord(CInt(a(1)), CStr(a(3)), CStr(a(4)))
                    record.ParentActivityId = CInt(a(2))
                    record.CurrentOperation = CStr(a(5))
                    record.PercentComplete = CInt(a(6))
                    record.SecondsRemaining = CInt(a(7))
                    record.RecordType = CType(CInt(a(8)), ProgressRecordType)
                    ui.WriteProgress(CLng(a(0)), record)
                Case "ReadLine" : Return ToNode(ui.ReadLine(), 0)
                Case "ReadLineAsSecureString" : Return ToNode(ui.ReadLineAsSecureString(), 0)
                Case "Prompt"
                    Dim fields As New Collection(Of FieldDescription)
                    For Each fd As XElement In args.Where(Function(x) x.Name.LocalName = "fd")
                        Dim d As New FieldDescription(CStr(fd.Attribute("n")))
                        d.Label = CStr(fd.Attribute("l"))
                        d.HelpMessage = CStr(fd.Attribute("h"))
                        d.ParameterTypeName = CStr(fd.Attribute("t"))
                        d.ParameterTypeFullName = CStr(fd.Attribute("ft"))
                        d.IsMandatory = CStr(fd.Attribute("m")) = "1"
                        fields.Add(d)
                    Next
                    Dim answers As Dictionary(Of String, PSObject) = ui.Prompt(CStr(a(0)), CStr(a(1)), fields)
                    Dim o As New XElement("o", New XElement("t", "System.Collections.Hashtable"))
                    If answers IsNot Nothing Then
                        For Each kv As KeyValuePair(Of String, PSObject) In answers
                            o.Add(New XElement("e", ToNode(kv.Key, 0), ToNode(kv.Value, 2)))
                        Next
                    End If
                    Return o
                Case "PromptForCredential" : Return ToNode(ui.PromptForCredential(CStr(a(0)), CStr(a(1)), CStr(a(2)), CStr(a(3))), 0)
                Case "PromptForCredential6" : Return ToNode(ui.PromptForCredential(CStr(a(0)), CStr(a(1)), CStr(a(2)), CStr(a(3)), CType(CInt(a(4)), PSCredentialTypes), CType(CInt(a(5)), PSCredentialUIOptions)), 0)
                Case "PromptForChoice"
                    Dim choices As New Collection(Of ChoiceDescription)
                    For Each ch As XElement In args.Where(Function(x) x.Name.LocalName = "ch")
                        choices.Add(New ChoiceDescription(CStr(ch.Attribute("l")), CStr(ch.Attribute("h"))))
                    Next
                    Return ToNode(ui.PromptForChoice(CStr(a(0)), CStr(a(1)), choices, CInt(a(2))), 0)
                Case Else
                    Return RawCall(ui.RawUI, f, a)
            End Select
            Return Nothing
        End Function

        Private Function RawCall(ByVal raw As PSHostRawUserInterface, ByVal f As String, ByVal a As Func(Of Integer, Object)) As XElement
            If raw Is Nothing Then Throw New HostException("The host has no raw user interface.")
            Select Case f
                Case "get_ForegroundColor" : Return ToNode(CInt(raw.ForegroundColor).ToString(), 0)
                Case "get_BackgroundColor" : Return ToNode(CInt(raw.BackgroundColor).ToString(), 0)
                Case "get_CursorPosition" : Return ToNode(raw.CursorPosition.X & "," & raw.CursorPosition.Y, 0)
                Case "get_WindowPosition" : Return ToNode(raw.WindowPosition.X & "," & raw.WindowPosition.Y, 0)
                Case "get_CursorSize" : Return ToNode(raw.CursorSize.ToString(), 0)
                Case "get_BufferSize" : Return ToNode(raw.BufferSize.Width & "," & raw.BufferSize.Height, 0)
                Case "get_WindowSize" : Return ToNode(raw.WindowSize.Width & "," & raw.WindowSize.Height, 0)
                Case "get_MaxWindowSize" : Return ToNode(raw.MaxWindowSize.Width & "," & raw.MaxWindowSize.Height, 0)
                Case "get_MaxPhysicalWindowSize" : Return ToNode(raw.MaxPhysicalWindowSize.Width & "," & raw.MaxPhysicalWindowSize.Height, 0)
                Case "get_KeyAvailable" : Return ToNode(If(raw.KeyAvailable, "1", "0"), 0)
                Case "get_WindowTitle" : Return ToNode(raw.WindowTitle, 0)
                Case "set_ForegroundColor" : raw.ForegroundColor = CType(Ints(CStr(a(0)))(0), ConsoleColor)
                Case "set_BackgroundColor" : raw.BackgroundColor = CType(Ints(CStr(a(0)))(0), ConsoleColor)
                Case "set_CursorPosition" : raw.CursorPosition = Coord(CStr(a(0)))
                Case "set_WindowPosition" : raw.WindowPosition = Coord(CStr(a(0)))
                Case "set_CursorSize" : raw.CursorSize = Ints(CStr(a(0)))(0)
                Case "set_BufferSize" : Dim v As Integer() = Ints(CStr(a(0))) : raw.BufferSize = New Size(v(0), v(1))
                Case "set_WindowSize" : Dim v As Integer() = Ints(CStr(a(0))) : raw.WindowSize = New Size(v(0), v(1))
                Case "set_WindowTitle" : raw.WindowTitle = CStr(a(0))
                Case "ReadKey"
                    Dim k As KeyInfo = raw.ReadKey(CType(CInt(a(0)), ReadKeyOptions))
                    Return ToNode(k.VirtualKeyCode & "," & AscW(k.Character) & "," & CInt(k.ControlKeyState) & "," & If(k.KeyDown, 1, 0), 0)
                Case "FlushInputBuffer" : raw.FlushInputBuffer()
                Case "SetBufferContents"
                    Dim rows As String() = CStr(a(1)).Split("|"c)
                    Dim width As Integer = If(rows.Length = 0, 0, rows(0).Split(";"c).Length)
                    Dim cells(rows.Length - 1, width - 1) As BufferCell
                    For r As Integer = 0 To rows.Length - 1
                        Dim parts As String() = rows(r).Split(";"c)
                        For c As Integer = 0 To Math.Min(width, parts.Length) - 1
                            cells(r, c) = Cell(parts(c))
                        Next
                    Next
                    raw.SetBufferContents(Coord(CStr(a(0))), cells)
                Case "FillBufferContents" : raw.SetBufferContents(Rect(CStr(a(0))), Cell(CStr(a(1))))
                Case "GetBufferContents"
                    Dim cells As BufferCell(,) = raw.GetBufferContents(Rect(CStr(a(0))))
                    Dim rows As New List(Of String)
                    For r As Integer = 0 To cells.GetLength(0) - 1
                        Dim parts As New List(Of String)
                        For c As Integer = 0 To cells.GetLength(1) - 1
                            parts.Add(CellText(cells(r, c)))
                        Next
                        rows.Add(String.Join(";", parts))
                    Next
                    Return ToNode(String.Join("|", rows), 0)
                Case "ScrollBufferContents" : raw.ScrollBufferContents(Rect(CStr(a(0))), Coord(CStr(a(1))), Rect(CStr(a(2))), Cell(CStr(a(3))))
                Case Else
                    Throw New HostException("Unknown host call " & f)
            End Select
            Return Nothing
        End Function
#End Region
    End Class
End Namespace
