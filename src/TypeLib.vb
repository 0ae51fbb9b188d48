' Reads COM type-library metadata for interfaces named as "System.__ComObject#{guid}" and builds
' editor quick-info markup for cmdlets, methods and properties. GetCOMSignature and
' AnalyzeInterface follow the same route: they take the interface GUID from the type name, find
' its type library through the HKLM Interface and Typelib registry keys, load it with LoadTypeLib
' and walk the interface's function descriptions. GetCOMSignature rewrites one member's definition
' with the library's parameter names and adds shorter overloads for optional arguments.
' AnalyzeInterface caches every function's documentation in the "COMMember" table of the shared
' main database and then saves it. SplitDefinitions splits such overload lists, and
' GetQuickInfoForFunctionDeclaration renders tooltip markup for the overload the editor has
' selected.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports PSP.Components
Imports PSP.Components.EditorSnapin
Imports System.Text
Imports ActiproSoftware.SyntaxEditor
Imports System.Security.Principal
Imports System.Management.automation
Imports System.ComponentModel
Imports System.DirectoryServices
Imports PSP.Components.CodeExpansion
Imports System.Management
Imports Microsoft.PowerShell.Commands


Module TypeLib

    ''' <summary>
    ''' Frees a BSTR allocated by OLE Automation.
    ''' </summary>
    Private Declare Function SysFreeString Lib "oleaut32.dll" (bstr As IntPtr) As Integer

    ''' <summary>
    ''' With PreserveSig False, a failing HRESULT from LoadTypeLib is raised as an exception, and
    ''' the ITypeLib out-parameter becomes the return value.
    ''' </summary>
    <DllImport("oleaut32.dll", CharSet:=CharSet.Unicode, PreserveSig:=False)>
    Private Function LoadTypeLib(ByVal szFile As String) As System.Runtime.InteropServices.ComTypes.ITypeLib
    End Function

    Private Function isCleanSystem() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns mi unchanged if it is not a COM object member, if either registry key is missing, or
    ''' if no function name matches mi.Name. Otherwise it returns a new MemberDefinition with the
    ''' rebuilt signature. docu is assigned only when a function matches.
    ''' </summary>
    Function GetCOMSignature(ByVal mi As MemberDefinition, ByRef docu As String) As MemberDefinition

        If Not mi.TypeName.ToLower().StartsWith("system.__comobject#{") Then Return mi
        Dim regLocClass As RegistryKey
        Dim regLocTLB As RegistryKey
        Dim funcDesc As ComTypes.FUNCDESC
        Dim numFuncs As Integer
        Dim g As Guid
        Dim pType As IntPtr
        Dim regLocation, fileName As String
        ' InStr is one-based, so Substring(n + 1) skips both "#" and "{". For "x#{ab}", n is 2 and
        ' Substring(3) gives "ab}", and the Replace then leaves "ab".
        Dim n As Integer = InStr(mi.TypeName, "#")
        Dim sContent As String = mi.TypeName.Substring(n + 1)
        sContent = sContent.Replace("}", "")
        g = New Guid(sContent)
        ' By COM registration convention, the default value of Interface\{guid}\Typelib holds the
        ' type library's GUID, and its "Version" value holds the library version.
        regLocation = "Software\Classes\Interface\{" & sContent & "}\Typelib"
        regLocClass = Registry.LocalMachine.OpenSubKey(regLocation, False)
        If (regLocClass Is Nothing) Then Return mi
        Dim psFileName As String = CStr(regLocClass.GetValue(""))
        Dim psVersion As String = CStr(regLocClass.GetValue("Version"))
        regLocClass.Close()
        ' Only locale 0 and the Win32 platform subkey are looked up. A library registered only
        ' under other subkeys therefore makes the method return mi.
        regLocation = "Software\Classes\Typelib\" + psFileName + "\" + psVersion + "\0" + "\Win32"
        regLocTLB = Registry.LocalMachine.OpenSubKey(regLocation, False)
        If (regLocTLB Is Nothing) Then Return mi
        fileName = CStr(regLocTLB.GetValue(""))
        regLocTLB.Close()

        Dim doctType, docuText, docuHelp As String
        Dim docuID As Integer

        ' There is no handler in this method, so a load failure propagates to the caller.
        Dim tLib As System.Runtime.InteropServices.ComTypes.ITypeLib = LoadTypeLib(fileName)
        Dim tInfo As System.Runtime.InteropServices.ComTypes.ITypeInfo = Nothing
        tLib.GetTypeInfoOfGuid(g, tInfo)
        ' The TYPEATTR is copied into a managed structure before ReleaseTypeAttr frees the
        ' unmanaged one. Only cFuncs is needed from it.
        tInfo.GetTypeAttr(pType)
        Dim typeAttr As ComTypes.TYPEATTR = DirectCast(Marshal.PtrToStructure(pType, GetType(ComTypes.TYPEATTR)), ComTypes.TYPEATTR)
        numFuncs = typeAttr.cFuncs
        tInfo.ReleaseTypeAttr(pType)

        Dim i As Int32
        Dim pFuncDesc As IntPtr

        For i = 0 To numFuncs - 1
            tInfo.GetFuncDesc(i, pFuncDesc)
            funcDesc = DirectCast(Marshal.PtrToStructure(pFuncDesc, GetType(ComTypes.FUNCDESC)), ComTypes.FUNCDESC)
            doctType = ""
            docuText = ""
            docuHelp = ""
            ' The array gets cParams + 1 slots because GetNames writes the function name at index
            ' 0, followed by the parameter names.
            Dim names(funcDesc.cParams) As String
            Dim cNames As Integer
            tInfo.GetNames(funcDesc.memid, names, names.Length, cNames)

            ' The names are compared case-insensitively, and the first matching function
            ' description wins.
            If names(0).ToLower() = mi.Name.ToLower() Then
                ' The outputs are name, doc string, help context and help file, so docu receives
                ' the doc string and not the name.
                tInfo.GetDocumentation(funcDesc.memid, doctType, docuText, docuID, docuHelp)
                docu = docuText
                If isCleanSystem() Then
                    SysFreeString(VarPtr(doctType))
                    SysFreeString(VarPtr(docuText))
                    SysFreeString(VarPtr(docuHelp))
                End If

                ' The groups split a definition such as "void Add (string, int) x": group 1 holds
                ' the return type, group 3 the comma-separated parameter types, and group 4 the
                ' trailing text. The types come from the existing definition and are paired by
                ' position with the library's parameter names.
                Dim sigPattern As String = "(.*?) (.*?) \((.*?)\)(.*)"
                Dim regex As New System.Text.RegularExpressions.Regex(sigPattern)
                Dim caps = regex.Match(mi.Definition).Groups
                Dim types() As String = caps(3).Value.Split(","c)

                Dim methodSig As String = caps(1).Value & " " & names(0) & " ("
                Dim psep As String = ""
                Dim osig As String = ""

                ' Before each optional parameter is appended, the signature built so far is closed
                ' and stored as an extra overload. For "void Add (string, int)" with parameters a
                ' and optional b, the result is "void Add (string a, int b), void Add (string a)".
                For p As Integer = 1 To funcDesc.cParams
                    If isOptional(funcDesc, p - 1) Then
                        osig &= ", " & methodSig & ")"
                    End If
                    methodSig &= psep & types(p - 1) & " " & names(p)
                    psep = ","
                Next

                methodSig &= ")" & osig & caps(4).Value
                Dim md As New MemberDefinition(mi.TypeName, mi.Name, mi.MemberType, methodSig)
                ' The matched function description is released here because the method returns
                ' early; other descriptions are released after the name test.
                tInfo.ReleaseFuncDesc(pFuncDesc)
                Return md
            End If
            tInfo.ReleaseFuncDesc(pFuncDesc)
        Next
        Return mi
    End Function

    ''' <summary>
    ''' Returns True when the interface's rows already exist in COMMember or have just been added
    ''' and saved. It returns False for non-COM type names, missing registry keys, or any exception.
    ''' </summary>
    Function AnalyzeInterface(ByVal mi As MemberDefinition) As Boolean
        If Not mi.TypeName.ToLower().StartsWith("system.__comobject#{") Then Return False
        Dim regLocClass As RegistryKey
        Dim regLocTLB As RegistryKey
        Dim m_Table As DataTable
        Dim funcDesc As ComTypes.FUNCDESC
        Dim numFuncs As Integer
        Dim g As Guid
        Dim pType As IntPtr
        Dim regLocation, fileName As String
        Dim docuID As Integer

        Try

            ' The cache is keyed by the lower-cased full type name stored in the Guid column,
            ' which is the same value written at the row fill below. An interface whose rows exist
            ' is not read again.
            m_Table = Components.CodeExpansion.Database.GetMainDatabase().Tables("COMMember")
            If m_Table.Select("Guid='" & mi.TypeName.ToLower & "'").Length > 0 Then Return True

            Dim n As Integer = InStr(mi.TypeName, "#")
            Dim sContent As String = mi.TypeName.Substring(n + 1)
            sContent = sContent.Replace("}", "")
            g = New Guid(sContent)

            regLocation = "Software\Classes\Interface\{" & sContent & "}\Typelib"
            regLocClass = Registry.LocalMachine.OpenSubKey(regLocation, False)

            If (regLocClass Is Nothing) Then Return False

            Dim psFileName As String = CStr(regLocClass.GetValue(""))
            Dim psVersion As String = CStr(regLocClass.GetValue("Version"))
            regLocClass.Close()

            regLocation = "Software\Classes\Typelib\" + psFileName + "\" + psVersion + "\0" + "\Win32"
            regLocTLB = Registry.LocalMachine.OpenSubKey(regLocation, False)

            If (regLocTLB Is Nothing) Then Return False

            fileName = CStr(regLocTLB.GetValue(""))
            regLocTLB.Close()

            Dim tLib As System.Runtime.InteropServices.ComTypes.ITypeLib = LoadTypeLib(fileName)
            Dim tInfo As System.Runtime.InteropServices.ComTypes.ITypeInfo = Nothing
            tLib.GetTypeInfoOfGuid(g, tInfo)
            tInfo.GetTypeAttr(pType)
            Dim typeAttr As ComTypes.TYPEATTR = DirectCast(Marshal.PtrToStructure(pType, GetType(ComTypes.TYPEATTR)), ComTypes.TYPEATTR)
            numFuncs = typeAttr.cFuncs
            tInfo.ReleaseTypeAttr(pType)

            Dim i As Int32
            Dim pFuncDesc As IntPtr

            For i = 0 To numFuncs - 1
                tInfo.GetFuncDesc(i, pFuncDesc)
                funcDesc = DirectCast(Marshal.PtrToStructure(pFuncDesc, GetType(ComTypes.FUNCDESC)), ComTypes.FUNCDESC)
                Dim docuText As String = ""
                Dim docuHelp As String = ""
                Dim docuHlpTopic As String = ""
                Dim names(funcDesc.cParams) As String
                Dim cNames As Integer
                tInfo.GetNames(funcDesc.memid, names, names.Length, cNames)
                ' GetDocumentation yields the member name, doc string, help context and help file.
                ' These land in the Name, Description, HelpTopic and HelpFile columns
                ' respectively.
                tInfo.GetDocumentation(funcDesc.memid, docuText, docuHelp, docuID, docuHlpTopic)
                Dim rw As DataRow = m_Table.NewRow()
                ' A failing column assignment is logged, and the partly filled row is still added
                ' to the table.
                Try
                    rw("Name") = docuText
                    rw("Description") = docuHelp
                    rw("HelpTopic") = docuID
                    rw("HelpFile") = docuHlpTopic
                    rw("Guid") = mi.TypeName.ToLower()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
                m_Table.Rows.Add(rw)
                If isCleanSystem() Then
                    SysFreeString(VarPtr(docuText))
                    SysFreeString(VarPtr(docuHelp))
                    SysFreeString(VarPtr(docuHlpTopic))
                End If
                tInfo.ReleaseFuncDesc(pFuncDesc)
            Next
            ' The database is saved once, after all functions of the interface have been added.
            Components.CodeExpansion.Database.SaveMainDatabase(False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function VarPtr(ByVal e As Object) As IntPtr
        Dim GC As GCHandle = GCHandle.Alloc(e, GCHandleType.Pinned)
        Dim GCp As IntPtr = GC.AddrOfPinnedObject()
        GC.Free()
        Return GCp
    End Function

    ''' <summary>
    ''' lprgelemdescParam points to an unmanaged array with one ELEMDESC per parameter. Element
    ''' index is read at base + index * SizeOf(ELEMDESC), so index 2 lies two structure sizes past
    ''' the base. The result is True when PARAMFLAG_FOPT is set.
    ''' </summary>
    Private Function isOptional(ByRef fd As ComTypes.FUNCDESC, ByVal index As Integer) As Boolean
        Dim elemDesc As ComTypes.ELEMDESC
        Dim varPtrNext As Integer = index * Marshal.SizeOf(GetType(ComTypes.ELEMDESC))
        Dim pVarNext As New IntPtr(fd.lprgelemdescParam.ToInt64 + varPtrNext)
        elemDesc = DirectCast(Marshal.PtrToStructure(pVarNext, GetType(ComTypes.ELEMDESC)), ComTypes.ELEMDESC)
        Return (elemDesc.desc.paramdesc.wParamFlags And ComTypes.PARAMFLAG.PARAMFLAG_FOPT) > 0

    End Function

    ''' <summary>
    ''' Splits an overload list at commas outside parentheses. inSub is a flag rather than a depth
    ''' count, so the first ")" ends a parenthesised region.
    ''' </summary>
    Friend Function SplitDefinitions(def As String) As String()

        ' An empty definition, or one that is just ")", yields an empty array.
        If def = "" OrElse def = ")" Then Return New String() {}

        Dim inSub As Boolean = False
        Dim lbrCount As Integer = 0
        Dim ad As New StringBuilder
        For Each c As Char In def
            Select Case c
                Case "("c
                    If Not inSub Then inSub = True
                Case ")"c
                    If inSub Then inSub = False
                ' A top-level comma is replaced by a tab, and lbrCount = 2 drops both that comma
                ' and the following character. For "A (x, y), A (x)", the result is "A (x, y)" and
                ' "A (x)".
                Case ","c
                    If Not inSub Then
                        ad.Append(vbTab)
                        lbrCount = 2
                    End If
            End Select
            If lbrCount = 0 Then
                ad.Append(c)
            Else
                lbrCount -= 1
            End If
        Next

        Return ad.ToString().Split(vbTab)
    End Function

    ''' <summary>
    ''' Builds IntelliPrompt markup for one overload, choosing the first matching branch in this
    ''' order: single cmdlet parameter, cmdlet parameter set, method, and any other member.
    ''' selectedIndex picks the overload and, for cmdlet definitions, the parameter set.
    ''' parameterIndex is zero-based on entry.
    ''' </summary>
    Friend Function GetQuickInfoForFunctionDeclaration(syntaxEditor As SyntaxEditor, functionDeclaration As FuncDef, parameterIndex As Integer, selectedIndex As Integer) As String

        functionDeclaration.SetOverload(selectedIndex)

        Dim sb As New System.Text.StringBuilder()

        ' Escape text
        Dim name As String = IntelliPrompt.EscapeMarkupText(functionDeclaration.Name)

        ' Any exception is logged, and whatever markup was built up to that point is returned.
        Try
            ' The cmdlet branch describes a single parameter: its description, expected type or
            ' switch note, and how it binds from the pipeline.
            If functionDeclaration.Source = FuncDef.MethodOrigin.Cmdlet Then
                sb.Append("<img src=""resource:PublicMethod"" align=""absbottom""/> ")
                sb.Append("<span style=""color: blue;"">Cmdlet</span> ")
                sb.Append(String.Format("<span style=""color: teal;"">{0}</span>", name))
                If functionDeclaration.ParameterDescription <> "" Then sb.Append(String.Format("<br/><span style=""color: green;""><b>{0}</b>: {1}</span>", System.Web.HttpUtility.HtmlEncode("-" & functionDeclaration.ParameterName), System.Web.HttpUtility.HtmlEncode(functionDeclaration.ParameterDescription)))
                If functionDeclaration.ParameterType <> "" Then
                    ' Switch parameters take no argument, so their type is replaced by an
                    ' explanatory note.
                    If functionDeclaration.ParameterType.ToLower() = "system.management.automation.switchparameter" Then
                        sb.Append("<br/><span style=""color: green;""><b>Switch Parameter</b>: No Argument required or allowed.</span>")
                    Else
                        sb.Append(String.Format("<br/><span style=""color: green;""><b>Expected Type</b>: {0}</span>", System.Web.HttpUtility.HtmlEncode(functionDeclaration.ParameterType)))
                    End If
                End If
                If functionDeclaration.ParameterInfo.ValueFromPipeline AndAlso functionDeclaration.ParameterInfo.ValueFromPipelineByPropertyName Then
                    sb.Append("<br/>Accepts pipeline input directly or by property name.")
                ElseIf functionDeclaration.ParameterInfo.ValueFromPipeline Then
                    sb.Append("<br/>Accepts pipeline input.")
                ElseIf functionDeclaration.ParameterInfo.ValueFromPipelineByPropertyName Then
                    sb.Append("<br/>Accepts pipeline input by property name.")
                End If
                sb.Append("<br/><img src=""F1""/><a href=""F1:" & name & """>" & IntelliPrompt.EscapeMarkupText("  Get Help") & "</a>")
                Return sb.ToString()
            ElseIf functionDeclaration.Source = FuncDef.MethodOrigin.CmdletDefinition Then

                ' selectedIndex indexes the cmdlet's parameter sets here. In the signature,
                ' mandatory parameters are shown in bold and optional ones in brackets. For
                ' example, a mandatory Path and an optional Force give " <b>-Path</b> [-Force]".
                Dim parameterSet As String = CType(functionDeclaration.CmdletInfo, CommandInfo).ParameterSets(selectedIndex).Name
                If CType(functionDeclaration.CmdletInfo, CommandInfo).ParameterSets(selectedIndex).IsDefault Then parameterSet &= " (Default)"
                Dim sig As String = ""
                For Each param As CommandParameterInfo In CType(functionDeclaration.CmdletInfo, CommandInfo).ParameterSets(selectedIndex).Parameters
                    If param.IsMandatory Then
                        sig &= " <b>" & System.Web.HttpUtility.HtmlEncode("-" & param.Name) & "</b>"
                    Else
                        sig &= " [" & System.Web.HttpUtility.HtmlEncode("-" & param.Name) & "]"
                    End If
                Next
                sb.Append("<img src=""resource:PublicMethod"" align=""absbottom""/> ")
                sb.Append("<span style=""color: blue;"">Cmdlet</span> ")
                sb.Append(String.Format("<span style=""color: teal;"">{0}</span>", name))
                ' The parameter set name is shown only when the cmdlet has more than one set.
                If CType(functionDeclaration.CmdletInfo, CommandInfo).ParameterSets.Count > 1 Then sb.Append(String.Format("<br/><span style=""color: green;""><b>{0}</b>: {1}</span>", "Parameterset", parameterSet))
                sb.Append(String.Format("<br/><span style=""color: green;"">{0}</span>", sig))
                sb.Append("<br/><img src=""F1""/><a href=""F1:" & CType(functionDeclaration.CmdletInfo, CommandInfo).Name & """>" & IntelliPrompt.EscapeMarkupText("  Get Help") & "</a>" & "  <img src=""F1""/><a href=""searchCmdlet:" & CType(functionDeclaration.CmdletInfo, CommandInfo).Name & """>" & IntelliPrompt.EscapeMarkupText("  Search Internet") & "</a>")
                Return sb.ToString()
            ElseIf functionDeclaration.MemberType.ToLower().EndsWith("method") Then
                sb.Append("<img src=""resource:PublicMethod"" align=""absbottom""/> ")
                If functionDeclaration.ReturnType = "System.Void" Then
                    sb.Append("<span style=""color: blue;"">Sub</span> ")
                Else
                    sb.Append("<span style=""color: blue;"">Function</span> ")
                End If
                sb.Append(String.Format("<span style=""color: teal;"">{0}</span>", name))
                sb.Append("(")

                ' Converts the zero-based parameterIndex to the Collection's one-based numbering,
                ' so the argument under the cursor is bolded.
                parameterIndex += 1

                Dim c As Collection = functionDeclaration.Parameters
                Dim i As Integer
                For i = 1 To c.Count
                    If (i > 1) Then
                        sb.Append(", ")
                    End If
                    Dim argType As String = ""
                    Dim argName As String = ""
                    ' Each parameter entry is split at its first space into type and name. For
                    ' example, "System.String path" gives type "System.String" and name "path",
                    ' while "System.Int32" with no space gets the name "Value".
                    If c(i).ToString.Contains(" ") Then
                        argType = c(i).ToString.Substring(0, c(i).ToString.IndexOf(" "))
                        argName = c(i).ToString.Substring(argType.Length + 1)
                    Else
                        argType = c(i).ToString
                        argName = "Value"
                    End If


                    sb.Append("<span style=""color: gray;"">")
                    sb.Append(IntelliPrompt.EscapeMarkupText(argType))
                    sb.Append("</span> ")
                    If (parameterIndex = i) Then
                        sb.Append("<b>")
                    End If
                    sb.Append(IntelliPrompt.EscapeMarkupText(argName))
                    If (parameterIndex = i) Then
                        sb.Append("</b>")
                    End If
                Next i
                sb.Append(")")

                If functionDeclaration.ReturnType <> "System.Void" Then sb.Append(IntelliPrompt.EscapeMarkupText(" As " & functionDeclaration.ReturnType))

                ' The member description uses selectedIndex directly, whereas the parameter
                ' description below passes Translate(selectedIndex) together with the one-based
                ' parameterIndex.
                Dim desc As String = IntelliPrompt.EscapeMarkupText(functionDeclaration.MemberInfo(selectedIndex))
                If (desc <> "") Then
                    sb.Append(String.Format("<br/><span style=""color: green;"">{0}</span>", desc))
                End If
                ' A parameter description is looked up only when the overload has at least one
                ' parameter.
                If c.Count > 0 Then
                    Dim pDescRel As String = IntelliPrompt.EscapeMarkupText(functionDeclaration.MemberInfo.Parameter(functionDeclaration.Translate(selectedIndex), parameterIndex))
                    Dim pName As String = IntelliPrompt.EscapeMarkupText(functionDeclaration.MemberInfo.ParameterName(functionDeclaration.Translate(selectedIndex), parameterIndex))
                    If pDescRel <> "" Then sb.Append(String.Format("<br/><span style=""color: green;""><b>{0}</b>: {1}</span>", pName, pDescRel))
                End If
            Else
                ' Properties and all other member types end up here. Indexed parameters, if any,
                ' are listed in parentheses, with the current one in bold.
                sb.Append("<img src=""resource:PublicProperty"" align=""absbottom""/> ")
                sb.Append("<span style=""color: blue;"">property</span> ")
                sb.Append(String.Format("<span style=""color: teal;"">{0}</span>", IntelliPrompt.EscapeMarkupText(functionDeclaration.Name)))
                If Not (functionDeclaration.Parameters Is Nothing) AndAlso (functionDeclaration.Parameters.Count > 0) Then
                    sb.Append("(")
                    parameterIndex += 1

                    Dim c As Collection = functionDeclaration.Parameters
                    Dim i As Integer
                    For i = 1 To c.Count
                        If (i > 1) Then
                            sb.Append(", ")
                        End If
                        If parameterIndex = i Then
                            sb.Append("<b>")
                        End If
                        sb.Append(IntelliPrompt.EscapeMarkupText(CStr(c(i))))
                        If (parameterIndex = i) Then
                            sb.Append("</b>")
                        End If
                    Next

                    sb.Append(")")

                End If
                ' The markup ends with the raw definition and a sentence naming the member type.
                sb.Append("<br/>" & functionDeclaration.Definition)
                sb.Append("<br/>")
                sb.Append(String.Format("<span style=""color: green;"">This is a {0}.</span>", functionDeclaration.MemberType))
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        ' Also reached after a logged exception, so the caller can receive partial markup.
        Return sb.ToString()
    End Function

End Module
