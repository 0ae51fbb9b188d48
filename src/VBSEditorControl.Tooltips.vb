#Region "Imports"

Imports PSP.Components.EditorVBS
Imports PSP.Components.EditorSnapin
Imports ActiproSoftware.Shared
Imports ActiproSoftware.SyntaxEditor
#End Region

Partial Friend Class VBSEditorControl
    Inherits UserControlEditorBase

#Region "Declares"
#End Region


    ''' <summary>
    ''' Finds the call around the caret, looks up its entry in the type data and fills ParameterInfo
    ''' with the signature, current argument highlighted. Where the expected value is Boolean or an
    ''' Enum_ type it also opens the member list.
    ''' </summary>
    Private Sub HandleTooltip()

        ' Static locals keep their values between calls. While a call is running, a nested call
        ' (for example one dispatched by DoEvents further down) clears the flag and returns
        ' without doing anything.
        Static inhandle As Boolean = False
        Static lngCurLine As Long = 0
        Static lngAktline As Long = 0

        ' Errors from here on do not stop the method; each failing statement is skipped and the
        ' hint may be built from partial data.
        On Error Resume Next

        If inhandle Then 'Disable reentrancy. 
            inhandle = False
            Exit Sub
        End If

        inhandle = True

        Dim tok As TokenBase, ti As cArgInfo, strArg As String, cg As cArguments
        Dim strFuncHint As String, _data As DataSet
        Dim retInfo As cParsePositionInfo, StartPos As Integer
        Dim blnFound As Boolean, blnProperty As Boolean, blnIsProperty As Boolean

        blnFound = False
        Dim cData As Collection
        blnProperty = False
        blnIsProperty = False
        Dim cCol As New Collection

        ' Nothing means there is no call context at the caret, so the current hint is left as it
        ' is.
        ti = findargument(SyntaxEditorMain.SelectedView.GetCurrentToken)

        If ti Is Nothing Then
            inhandle = False
            Exit Sub
        End If

        If ti.isAssignment Then 'Is Assignment of Argument
            ' 999 is above any real argument count, so no argument gets highlighted and lngPos >
            ' ArgPosition never holds in the optional-argument test.
            ti.ArgPosition = 999
        End If

        strArg = SyntaxEditorMain.Document.GetTokenText(ti.MethodToken)

        ' A fresh DataSet for every call, so data from an earlier lookup is never reused.
        _data = New DataSet

        If ti.MethodToken.ID = 8010 Or ti.MethodToken.ID = 1 Then ' Method Call or Assignment
            If strArg.ToLower = "case" Then ' Searched Fallunterscheidung
                StartPos = HandleCaseCmd(ti.MethodToken)
                ' -1 means no start position was found; blnFound stays False and the hint is
                ' hidden further down.
                If StartPos > -1 Then
                    retInfo = _helper.ParseFromPosition(SyntaxEditorMain.Document, StartPos, True)
                    If HandleError(retInfo) Then
                        inhandle = False
                        Exit Sub
                    End If
                    cData = retInfo.Data
                    blnProperty = True
                    'if there is no argument then quit anyway
                    Select Case cData.Count
                        Case Is = 0
                            inhandle = False
                            Exit Sub
                        Case Is = 1 'if there is only one element, then this is the info we want
                            strArg = SyntaxEditorMain.Document.GetTokenText(cData(1))
                            _data = _typelibgenerator.GetObjectXML(New cRequestInfo("vbscript", "", ""), False, "").DataSet
                            ti.isAssignment = True
                            blnFound = True
                        Case Else
                            'there is only a function with arguments so we use the first info we have
                            On Error Resume Next
                            ' The last element is the entry to look up. It is removed before the
                            ' rest goes to GetObjectInfo, so only the owning object path remains.
                            ' Example: with 3 tokens, token 3 becomes strArg and tokens 1 to 2
                            ' describe the owner.
                            strArg = SyntaxEditorMain.Document.GetTokenText(cData.Item(cData.Count))
                            If Err.Number Then
                                inhandle = False
                                Exit Sub
                            End If
                            ' This turns off the Resume Next from the top for the rest of this
                            ' run, so later errors on this path reach the caller.
                            On Error GoTo 0
                            'first element is our argument so remove it after saving
                            cData.Remove(cData.Count)
                            Dim cxmlCase As cXMLInfo = GetObjectInfo(cData, "")
                            If cxmlCase Is Nothing Then
                                inhandle = False
                                Exit Sub
                            End If
                            _data = cxmlCase.Data
                            ti.isAssignment = True
                            blnFound = True
                    End Select
                End If
            Else
                ' Any other call or assignment is looked up in the built-in vbscript type library.
                _data = _typelibgenerator.GetObjectXML(New cRequestInfo("vbscript", "", ""), False, "").DataSet
                blnFound = True
            End If
        ElseIf (ti.MethodToken.ID = 8000) And (ti.isAssignment) Then 'A new class is constructed check for with block
            retInfo = _helper.ParseFromPosition(SyntaxEditorMain.Document, ti.MethodToken.StartOffset, True)
            ' The two with-block errors end quietly; every other code still uses retInfo.Data.
            Select Case retInfo.ErrorCode
                Case Is = cParsePositionInfo.errorcodes.no_with_block, cParsePositionInfo.errorcodes.no_parent
                    inhandle = False
                    Exit Sub
                Case Else
                    'collect function names/members
                    cData = retInfo.Data
                    blnProperty = True
                    Select Case cData.Count
                        Case Is = 0
                            inhandle = False
                            Exit Sub
                        Case Is = 1 'if there is only one element, then this is the info we want
                            strArg = SyntaxEditorMain.Document.GetTokenText(cData(1))
                            _data = _typelibgenerator.GetObjectXML(New cRequestInfo("vbscript", "", ""), False, "").DataSet
                            ti.isAssignment = True
                            blnFound = True
                        Case Else
                            'there is only a function with arguments so we use the first info we have
                            strArg = SyntaxEditorMain.Document.GetTokenText(cData(cData.Count))
                            'first element is our argument so remove it
                            cData.Remove(cData.Count)
                            _data = GetObjectInfo(cData, "").Data
                            ti.isAssignment = True
                            blnFound = True
                    End Select
            End Select

        ElseIf ti.MethodToken.ID = 50 Then 'a member call
            'Parameterinfo Objekte
            retInfo = _helper.ParseFromPosition(SyntaxEditorMain.Document, ti.MethodToken.StartOffset, False)
            'a function location can always be a object or a self-defined function
            If HandleError(retInfo) Then
                inhandle = False
                Exit Sub
            End If
            'collect function names/members
            cData = retInfo.Data
            If cData.Count = 0 Then
                'We don't have a possible prefix so we don't search
                inhandle = False
                Exit Sub
            End If
            Dim cxml As cXMLInfo = GetObjectInfo(cData, "")
            If cxml Is Nothing Then
                inhandle = False
                Exit Sub
            End If
            _data = cxml.Data

            blnFound = True

        ElseIf ti.MethodToken.ID = 24 Then 'Internal VBS Functions
            'only top level functions
            _data = GetFuncDesc(strArg)
            blnFound = True
        ElseIf ti.MethodToken.ID = 56778 Then 'Die Definition für ParamInfo

            'Die Methode 'new' hat immer eine Memberliste
            If strArg.ToLower = "new" Then 'Spezialfall
                'Memberlist anzeigen
                _oldlist = "bool"
                _memberlist.ImageList = SyntaxEditor.ReflectionImageList
                _memberlist.Clear()
                _memberlist.Add(New IntelliPromptMemberListItem("RegExp", 23, "Regular Expressions"))
                For Each tok In SyntaxEditorMain.Document.Tokens
                    Select Case tok.ID
                        Case Is = 753007 'User Defined function/Class
                            _memberlist.Add(New IntelliPromptMemberListItem(SyntaxEditorMain.Document.GetTokenText(tok), 26, "self-defined Class"))
                        Case Else
                    End Select
                Next
                ' For these IDs the list opens at the caret. Otherwise it covers the argument
                ' token's span, so a pick replaces the text already typed.
                Select Case ti.ArgumentToken.ID
                    Case Is = 9000, -1
                        _memberlist.Show()
                    Case Else
                        _memberlist.Show(ti.ArgumentToken.StartOffset, ti.ArgumentToken.Length)
                End Select
                ' Arrow keys must move in the member list, not cycle ParameterInfo entries.
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                inhandle = False
                Exit Sub
            End If

        End If
        If Not blnFound Then
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            inhandle = False
            Exit Sub
        End If
        If _data Is Nothing Then
            'No Info available
            inhandle = False
            Exit Sub
        End If
        Dim drXML As DataRow()
        'Get the right arguments
        drXML = _data.Tables("TypeLib").Select("Entry='" & strArg & "'")

        If drXML.Length = 0 Then
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            inhandle = False
            Exit Sub
        ElseIf drXML.Length > 1 Then
            'Show all info if there are more than one functions available 
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Clear()
        ElseIf Not blnProperty Then
            'Only one info could be found and this don't gives the user a therm so we search a function description
            'First split the arguments
            Dim strargs() As String
            ' Arguments are separated by "#" and fields by "|". The loop stops at the first empty
            ' piece, so a trailing "#" ends the list and an empty piece in the middle drops every
            ' argument after it.
            strargs = Split(drXML(0).Item("Arguments").ToString, "#")
            Dim strA As String
            Dim c As Reflection.PropertyInfo
            Dim cmemb() As Reflection.PropertyInfo
            Dim arg() As String, i As Int64
            ' Field i is written to the i-th property from GetProperties, so the field order in
            ' the string must match this property order.
            cmemb = GetType(cArguments).GetProperties
            For Each strA In strargs
                If strA = "" Then Exit For
                arg = Split(strA, "|")
                'no class then field, method or property
                cg = New cArguments
                i = 0
                For Each c In cmemb
                    Select Case c.PropertyType.ToString
                        Case Is = "System.Boolean"
                            ' An empty Boolean field becomes False. Other text goes through CType,
                            ' which takes "True"/"False" or numeric text.
                            If arg(i) = "" Then
                                c.SetValue(cg, False, Nothing)
                            Else
                                c.SetValue(cg, CType(arg(i), Boolean), Nothing)
                            End If
                        Case Is = "System.Int64"
                            c.SetValue(cg, CType(arg(i), Int64), Nothing)
                        Case Is = "System.String"
                            c.SetValue(cg, arg(i), Nothing)
                        Case Else
                            MsgBox("STOP30")
                    End Select
                    i += 1
                Next
                cCol.Add(cg)
            Next
            Dim strF As String = ""
            'IF We have a Function without arguments then we usually don't have a xml entry for it
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Clear()
            Select Case CType(drXML(0).Item("FuncType").ToString, Integer)
                Case 0
                    strF = "Sub "
                Case 1
                    strF = "Function "
                Case 2, 3, 4, 5, 6, 7 'a property is always a sub or function

                    strF = "Property "
                    blnIsProperty = True
                Case Else
                    strF = "Unknown "
            End Select
            strF &= "<b>" & strArg & "</b>("
            Dim lngargs As Long
            'count the arguments
            lngargs = GetArgs(ti.MethodToken).Count
            strFuncHint = ""
            Dim lngPos As Int64 = 0
            Dim strSeparator As String = ""
            If drXML(0).Item("isEnumerator") Is DBNull.Value Then
                Dim blnnewinfo As Boolean = False
                Dim lngnewPos As Long = 0
                Dim i64isOptional As Long

                ' Each pass adds one entry and stops at the next optional argument beyond both the
                ' caret and the typed count. lngnewPos only grows, so the loop ends. Example: a,
                ' [b], [c] with ArgPosition 1 and one typed argument gives "F(a)", then "F(a[,
                ' b])", then "F(a[, b[, c]])".
                Do
                    blnnewinfo = False
                    strFuncHint = strF
                    strSeparator = ""
                    lngPos = 0
                    i64isOptional = 0
                    'Loop through the arguments
                    For Each cg In cCol
                        lngPos += 1
                        If cg.isOptional Then
                            'If we have optional arguments then mark with [
                            'which correspond with ] after the argument list
                            If ((lngPos > ti.ArgPosition Or ti.ArgPosition = 1) And lngPos > lngargs) Then
                                'avoid an endless loop
                                'String must be longer (the turn before) or the first position has the info
                                If lngPos > lngnewPos Then
                                    lngnewPos = lngPos
                                    blnnewinfo = True
                                    Exit For
                                End If
                            End If
                            strFuncHint &= "["
                            i64isOptional += 1
                        End If
                        strFuncHint &= strSeparator
                        If cg.isByVal = False Then
                            ' Arguments with isByVal False are marked ByRef in red.
                            strFuncHint &= "<span style=""color:red"">ByRef</span> "
                        End If
                        If lngPos = ti.ArgPosition Then
                            strFuncHint &= "<span style=""color:#FE914E; font-weight: bold;"">"
                        End If
                        strFuncHint &= cg.Name
                        If lngPos = ti.ArgPosition Then
                            strFuncHint &= "</span>"
                        End If
                        ' VarType 9 (vbObject) has no GetVarType name, so the object's GUIDName is
                        ' shown.
                        If cg.VarType = 9 Then
                            strFuncHint &= " As " & cg.GUIDName
                        Else
                            strFuncHint &= " As " & _typelibgenerator.GetVarType(cg.VarType, "")
                        End If
                        strSeparator = ", "
                    Next

                    ' One "]" per "[" opened in this pass, which gives the nested form "[, b[,
                    ' c]]".
                    strFuncHint &= New String("]"c, CInt(i64isOptional))

                    ' Without a ReturnVarType no entry is added and nothing is shown.
                    If drXML(0).Item("ReturnVarType") Is DBNull.Value Then
                        inhandle = False
                        Exit Sub
                    End If

                    'A Function can also be used to Assign a value to a unknown var so we allow this for lower risk
                    strFuncHint &= ")"
                    If drXML(0).Item("ReturnVarType") = 9 Then
                        strFuncHint += " As " & drXML(0).Item("GUIDName")
                        Select Case drXML(0).Item("FuncType")
                            Case Is = 1, 2, 3, 4, 5, 7, 10
                            Case Else
                        End Select

                        Select Case drXML(0).Item("FuncType")
                            Case Is = 2, 3, 6, 7
                                'Possible Assignment --> Maybe better distinction depending
                                'on variable selection or parameter selection
                            Case Else
                        End Select
                    Else
                        Dim h As String = ""
                        strFuncHint &= " As " & _typelibgenerator.GetVarType(CType(drXML(0).Item("ReturnVarType"), Int64), h)
                        Select Case drXML(0).Item("FuncType")
                            Case Is = 1, 2, 3, 4, 5, 7, 10
                            Case Else
                        End Select
                        Select Case drXML(0).Item("FuncType")
                            Case Is = 2, 3, 6, 7
                                'Possible Assignment
                            Case Else
                        End Select
                    End If
                    SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Add(strFuncHint)
                Loop While blnnewinfo
                ' Starts on the first, shortest entry. Arrow-key cycling is only enabled when more
                ' than one entry exists.
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex = 0
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Count > 1
            Else
                'Here we know that function is part of a class and the dot member prefix
                strFuncHint = strF
                ' The first entry has no arguments and uses GUIDName. The second lists the
                ' arguments in brackets and uses the Alternate* columns.
                strFuncHint += ") As " & drXML(0).Item("GUIDName")
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Add(strFuncHint)
                strFuncHint = strF
                If cCol.Count > 0 Then strFuncHint &= "["
                lngPos = 0
                strSeparator = ""
                For Each cg In cCol
                    lngPos += 1
                    strFuncHint &= strSeparator
                    strSeparator = ", "
                    If lngPos = ti.ArgPosition Then
                        strFuncHint &= "<span style=""color:#AAAAFF; font-weight: bold;"">"
                    End If
                    strFuncHint &= cg.Name
                    If lngPos = ti.ArgPosition Then
                        strFuncHint &= "</span>"
                    End If
                Next
                If cCol.Count > 0 Then strFuncHint &= "]"
                ' An object return (9) shows AlternateGUIDName; any other return type is named
                ' through GetVarType.
                If drXML(0).Item("AlternateReturnVarType") = 9 Then
                    strFuncHint += " As " & drXML(0).Item("AlternateGUIDName")
                Else
                    strFuncHint += " As " & _typelibgenerator.GetVarType(CType(drXML(0).Item("AlternateReturnVarType"), Int64), "")
                End If
                'Expand to action semantic
                strFuncHint &= "<br/>Lesen:"
                If cCol.Count > 0 Then SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Add(strFuncHint)
                ' Index 1 is the argument entry, which is only added when cCol has items.
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex = 1
            End If
        Else
            ' Entries found through case or with blocks only get a generic return-value line, with
            ' no argument list.
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Clear()
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info.Add("Return value of <b>" & strArg & "</b>")
        End If
        If ti.isAssignment Then
            'Parameterinfo Objekte
            'Now Find out if we can find valid object properties for this assignment
            'and eventually close the member list
            If (blnIsProperty Or Not blnIsProperty) Then
                ' For an assignment the hint is anchored at the argument token, not at the method
                ' name.
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(ti.ArgumentToken.StartOffset)
                'We only know a datatype if the function has no arguments
                ' Second Show Memberlist of properties 
                If drXML(0).Item("GUIDName").ToString.StartsWith("Enum_") Then
                    'So we can prepare data for assignments
                    'A Class together with Enum
                    If ti.isMemberlist Then
                        ' Asks for the Enum_ type itself from its TypeLib so its members can be
                        ' listed as values.
                        Dim li As New cRequestInfo("", CStr(drXML(0).Item("GUIDName")), CStr(drXML(0).Item("TypeLib")))
                        Dim _datan As DataSet = _typelibgenerator.GetObjectXML(li, True, "").DataSet
                        'Achtung VBS: Don't show memberlist if something else is hit
                        'only for spaces and mouse clicks 
                        Select Case ti.ArgumentToken.ID
                            ' For these IDs the list is placed from offset 0 to ti.Offset.
                            ' Otherwise it spans the argument token, widened by ti.Offset.
                            Case Is = 9000, -1, 30
                                DoMemberlist(_datan, 0, ti.Offset, drXML(0).Item("GUIDName").ToString, True)
                            Case Else
                                DoMemberlist(_datan, ti.ArgumentToken.StartOffset, ti.ArgumentToken.Length + ti.Offset, drXML(0).Item("GUIDName").ToString, True)
                        End Select
                        SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                    End If
                Else
                    ' We also have a way to change values without class information
                    ' These Values are more simple so we only handle here assistance
                    'for assignments (Assignment operator or direct assignment)
                    Select Case drXML(0).Item("ReturnVarType")
                        Case Is = 11 ' datatype Boolean
                            'Memberlist anzeigen
                            If _oldlist <> "bool" Then 'Spezialfall
                                _oldlist = "bool"
                                _memberlist.ImageList = SyntaxEditor.ReflectionImageList
                                _memberlist.Clear()
                                _memberlist.Add(New IntelliPromptMemberListItem("vbTrue", 18, "Wahr, zutreffend"))
                                _memberlist.Add(New IntelliPromptMemberListItem("vbFalse", 18, "Falsch, nicht zutreffend"))
                            End If
                            Select Case ti.ArgumentToken.ID
                                Case Is = 9000, -1
                                    _memberlist.Show()
                                Case Else
                                    _memberlist.Show(ti.ArgumentToken.StartOffset, ti.ArgumentToken.Length)
                            End Select
                            SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                        Case Else
                    End Select
                End If
            ElseIf lngAktline = lngCurLine Then 'It's only a before check
                'so es pfeile auf dem ersten Klammerpaar
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(ti.MethodToken.StartOffset)
            Else
                'every other is at the first found position
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(SyntaxEditorMain.Document.Lines.Item(CInt(lngCurLine)).StartOffset)
            End If
        ElseIf Not blnIsProperty Then
            If lngAktline = lngCurLine Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(ti.MethodToken.StartOffset)
                ' DoEvents lets the popup paint. Events it dispatches can call this method again,
                ' and the inhandle check turns those calls away.
                System.Windows.Forms.Application.DoEvents()
            Else
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(SyntaxEditorMain.Document.Lines.Item(CInt(lngCurLine)).StartOffset)
                System.Windows.Forms.Application.DoEvents()
            End If
            'target the next argument
            If ti.ArgPosition <= cCol.Count And ti.ArgPosition > 0 Then
                cg = cCol.Item(ti.ArgPosition)
                If cg.GUIDName <> "" Then
                    If cg.GUIDName.StartsWith("Enum_") Then
                        'So we can prepare data for assignments
                        'A Class together with Enum
                        If ti.isMemberlist Then
                            Select Case cg.GUIDName.ToLower
                                Case Is = "enum_pid"
                                    Select Case ti.ArgumentToken.ID
                                        Case Is = 9000, -1
                                    End Select
                                Case Is = "enum_wmi"
                                    Select Case ti.ArgumentToken.ID
                                        Case Is = 9000, -1
                                    End Select
                                Case Else
                                    Dim li As New cRequestInfo("", cg.GUIDName, CStr(drXML(0).Item("Typelib")))
                                    Dim _datan As DataSet = _typelibgenerator.GetObjectXML(li, True, "").DataSet
                                    'prepare for members of Classes
                                    'Achtung VBS: Don't show memberlist if something else is hit
                                    Select Case ti.ArgumentToken.ID
                                        Case Is = 9000, -1
                                            ' The same span rules as for assignments, this time
                                            ' using the type of the argument at the caret.
                                            DoMemberlist(_datan, 0, ti.Offset, cg.GUIDName, True) 'Is ByVal Parameter
                                        Case Else
                                            DoMemberlist(_datan, ti.ArgumentToken.StartOffset, ti.ArgumentToken.Length + ti.Offset, cg.GUIDName, True) 'Is ByVal Parameter
                                    End Select
                            End Select
                            SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                        End If
                    End If
                Else
                    Select Case cg.VarType
                        Case Is = 11 ' datatype Boolean

                            If _oldlist <> "bool" Then 'Spezialfall VBS Const
                                _oldlist = "bool"
                                _memberlist.ImageList = SyntaxEditor.ReflectionImageList
                                _memberlist.Clear()
                                _memberlist.Add(New IntelliPromptMemberListItem("vbTrue", 18, "Wahr, zutreffend"))
                                _memberlist.Add(New IntelliPromptMemberListItem("vbFalse", 18, "Falsch, nicht zutreffend"))
                            End If
                            Select Case ti.ArgumentToken.ID
                                Case Is = 9000, -1
                                    _memberlist.Show()
                                Case Else
                                    _memberlist.Show(ti.ArgumentToken.StartOffset, ti.ArgumentToken.Length)
                            End Select
                            SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                    End Select
                End If
            End If
        ElseIf lngAktline = lngCurLine Then
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(ti.MethodToken.StartOffset)
        Else
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Show(SyntaxEditorMain.Document.Lines.Item(CInt(lngCurLine)).StartOffset)
        End If
        inhandle = False
    End Sub

    ''' <summary>
    ''' Cancel means the list closed without a pick. For a committed item tagged "i", the "tab"
    ''' trigger runs.
    ''' </summary>
    Private Sub SyntaxEditorMain_IntelliPromptMemberListClosed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If e.Cancel Then Return
        If _memberlist.SelectedItem.Tag IsNot Nothing Then
            Select Case _memberlist.SelectedItem.Tag
                Case Is = Nothing
                Case Is = "i"
                    ' Lets the messages from closing the list run before the trigger edits the
                    ' document.
                    Application.DoEvents()
                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, "", "")
                Case Else
            End Select
        End If
    End Sub

End Class
