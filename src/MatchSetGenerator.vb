' Produces the completion candidates for the text before the caret on a PowerShell command line. A
' last-word scanner first splits off the word being completed, and the trigger character then
' picks which PlusHostUserInterface generator is asked, using either the remote or the local
' variant depending on which public function is called. Parameter completion falls back to an XML
' hint file named after the command, loaded into a DataSet built by CreateUniversalDatabase. When
' a pass finds nothing, the sentence is cut to the text after its last "=" and tried once more.
' Each call overwrites the private fields with its last word, indices, quoting flag and result.
#Region " Imports "
Imports System.Text.RegularExpressions
Imports ActiproSoftware.SyntaxEditor
Imports PSP.PermissionCheck
Imports PSP.Components
Imports PSP.Components.PlusHost
Imports System.IO

#End Region

''' <summary>
''' The Lastword finder class was not that accurate for strings containing regex,
''' so I implemented this class to use a different algorithm less reliant on regex.
''' Tries to find matchset based on current triggername selection regardless of active proivders.
''' </summary>
Class MatchSetGenerator
    ''' <summary>
    ''' Holds the sentence of the most recent call. The fields below likewise keep that call's last
    ''' word, start index, replacement index, quoting flag and result, and each is overwritten by
    ''' every call that gets past the empty-input checks.
    ''' </summary>
    Dim _initialContent As Object
    Dim _cachedMatchSet As String()
    Dim _lastWord As String
    Dim _startIndex As Integer
    Dim _addQuotes As Boolean
    Dim _replacementIndexOut As Integer


#Region "GetMatchSetRemote"
    ''' <summary>
    ''' Remote counterpart of GetMatchSet: the control flow is the same, but candidates come from
    ''' the Remote generators on PlusHostUserInterface. Returns Nothing when nothing fits.
    ''' LastWordFinder fills lastword, replacementIndexOut and closingQuote, and startindex is
    ''' always set to -1.
    ''' </summary>
    Public Function GetMatchSetRemote(ByVal sentence As String, _
                                ByVal triggername As String, _
                                ByVal exec As RalleNix.PowerShell.PSPlusExec, _
                                ByRef addQuotes As Boolean, ByRef lastword As String, ByRef startindex As Integer, _
                                     ByRef replacementIndexOut As Integer, ByRef closingQuote As String, _
                                     Optional ByVal internal As Boolean = False) As String()

        GlobalVars.isRawMatchSet = False
        ' A null or whitespace-only sentence returns before any ByRef argument is written, so
        ' callers keep whatever values they passed in.
        If sentence Is Nothing Then Return Nothing
        If sentence.Trim.Length = 0 Then Return Nothing

        Dim hitcache As Boolean = sentence = _initialContent And False

        _initialContent = sentence

        startindex = -1

        ' FindLastWord returns the word being completed and writes the replacement index and any
        ' closing quote character through its ByRef arguments; both values steer the branches
        ' below.
        Dim lwf As New CodeExpansion.CodeExpansion.LastWordFinder(sentence)
        lastword = lwf.FindLastWord(replacementIndexOut, closingQuote)

        _lastWord = lastword
        _startIndex = startindex
        _replacementIndexOut = replacementIndexOut

        ' A last word such as "-Rec" forces the parameter branch, whatever trigger the caller
        ' passed.
        If lastword.StartsWith("-") Then
            triggername = "-"
        End If

        ' Cleared before the Select so that a triggername matching none of the four cases leaves
        ' Nothing.
        _cachedMatchSet = Nothing

        Dim temporary As Boolean = False
        Dim matchSetRestored As Boolean = False
        If Not internal AndAlso (matchSetRestored And Not main._mowactive And Not main.QuickClose) Then
            temporary = True
            main._mowtemp = True
        End If


        Do
            Select Case triggername

                ' Chr(0) and Tab both request general completion with quoting switched on. The
                ' test replacementIndexOut = 0 is handed to the generator as a Boolean.
                Case Chr(0)
                    addQuotes = True
                    _cachedMatchSet = _
                        RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetRemote(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                Case vbTab
                    addQuotes = True

                    _cachedMatchSet = _
                        RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetRemote(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                Case "-"

                    Dim hitSlushHere = False
                    _cachedMatchSet = Nothing

                    ' Inside an open single or double quote no generator is called, so the match
                    ' set stays Nothing and control falls through to the hint-file lookup below.
                    If closingQuote = """" Or closingQuote = "'" Then

                    ElseIf lastword.StartsWith("-") Then
                        ' A last word starting with "-" asks the generator for the cmdlet's
                        ' parameters.
                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetFromCmdletRemote(sentence, lastword, exec)
                    Else

                        If sentence.Contains("./") Then
                        End If

                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetRemote(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)

                        If _cachedMatchSet IsNot Nothing Then
                            If _cachedMatchSet.Length < 2 AndAlso _cachedMatchSet.Length > 0 Then
                                If lastword.StartsWith("-") AndAlso Not _cachedMatchSet(0).StartsWith("-") Then
                                    _cachedMatchSet = Nothing
                                    hitSlushHere = True
                                End If
                            End If
                        End If
                    End If

                    ' Hint fallback: the first space-separated token of the sentence names an XML
                    ' file in the hints folder, so "Get-Foo -x" looks for Get-Foo.xml. Each row
                    ' becomes "option<Tab>description". Any exception is written to the log and
                    ' not rethrown.
                    If _cachedMatchSet Is Nothing And Not hitSlushHere Then

                        Dim commandAndParameters As String() = Regex.Split(sentence, " ")
                        Dim command As String = commandAndParameters(0)
                        Try

                            Dim appfolder As String = cGetFolder.GetAppFolder(PermissionChecker.FolderType.Hints)
                            Dim hintpath As String = System.IO.Path.Combine(appfolder, command & ".xml")
                            If FileIO.FileSystem.FileExists(hintpath) Then

                                ' The table and its two string columns are created before ReadXml,
                                ' so the file's hinttable rows load into this schema.
                                Dim db As DataSet = CreateUniversalDatabase("hinttable", New String() {"option", "description"})
                                db.ReadXml(hintpath)
                                Dim Rows As DataRowCollection = db.Tables("hinttable").Rows
                                ReDim _cachedMatchSet(Rows.Count - 1)
                                Dim count As Integer = 0
                                For Each row As DataRow In Rows
                                    _cachedMatchSet(count) = row("option").ToString & vbTab & row("description").ToString
                                    count += 1
                                Next
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                ' Member or path completion after a dot; inside quotes nothing is generated.
                Case "."
                    _cachedMatchSet = Nothing
                    If closingQuote = """" Or closingQuote = "'" Then
                        _cachedMatchSet = Nothing
                    Else
                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetRemote(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                        If _cachedMatchSet IsNot Nothing Then

                            ' A lone candidate shorter than four characters, such as "abc", is
                            ' dropped.
                            If _cachedMatchSet.Length = 1 AndAlso _cachedMatchSet(0).Length < 4 Then
                                _cachedMatchSet = Nothing

                                If ((lastword = ").") = True) And False Then
                                End If

                            ElseIf _cachedMatchSet.Length > 0 Then

                                ' Otherwise the first candidate decides for the whole set. The set
                                ' is dropped if that candidate starts with "&", or if running
                                ' resolve-path on it (lowercased and quoted as a PowerShell
                                ' literal) returns anything other than Nothing.
                                Dim firstpath As String = _cachedMatchSet(0).ToLower
                                If firstpath.StartsWith("&") Then
                                    _cachedMatchSet = Nothing
                                Else
                                    Dim fps = exec.ExecuteCommandAndGetResultAsString("resolve-path " & PSEditorControl.QuotePSLiteral(firstpath))

                                    If fps IsNot Nothing Then
                                        _cachedMatchSet = Nothing
                                    End If
                                End If
                            End If


                        End If
                    End If

            End Select

            ' When there are no candidates, the loop retries with the text after the last "="
            ' (only if that "=" is past position 0), so "$x = Get-Ch" becomes "Get-Ch"; lastword
            ' is not recomputed. That remainder holds no further "=", so there are at most two
            ' passes before Nothing is returned.
            If _cachedMatchSet Is Nothing Then

                If sentence.LastIndexOf("=") > 0 Then
                    sentence = sentence.Substring(sentence.LastIndexOf("=") + 1).Trim
                Else
                    Exit Do

                End If
            End If

        Loop Until _cachedMatchSet IsNot Nothing

        ' Keeps the final quoting flag on the instance.
        _addQuotes = addQuotes

        If temporary Then
            temporary = False

        End If

        Return _cachedMatchSet
    End Function
#End Region

#Region "GetMatchSet"

    ''' <summary>
    ''' Same steps as GetMatchSetRemote, but it calls the local GenerateMatchSet and
    ''' GenerateMatchSetFromCmdlet instead. Any change to the selection rules has to be made in both
    ''' functions to keep local and remote completion alike.
    ''' </summary>
    Public Function GetMatchSet(ByVal sentence As String, _
                                ByVal triggername As String, _
                                ByVal exec As RalleNix.PowerShell.PSPlusExec, _
                                ByRef addQuotes As Boolean, ByRef lastword As String, ByRef startindex As Integer, _
                                     ByRef replacementIndexOut As Integer, ByRef closingQuote As String, _
                                     Optional ByVal internal As Boolean = False) As String()

        GlobalVars.isRawMatchSet = False
        If sentence Is Nothing Then Return Nothing
        If sentence.Trim.Length = 0 Then Return Nothing

        Dim hitcache As Boolean = sentence = _initialContent And False

        _initialContent = sentence

        startindex = -1

        Dim lwf As New CodeExpansion.CodeExpansion.LastWordFinder(sentence)
        lastword = lwf.FindLastWord(replacementIndexOut, closingQuote)

        _lastWord = lastword
        _startIndex = startindex
        _replacementIndexOut = replacementIndexOut

        If lastword.StartsWith("-") Then
            triggername = "-"
        End If

        _cachedMatchSet = Nothing

        Dim temporary As Boolean = False
        Dim matchSetRestored As Boolean = False
        If Not internal AndAlso (matchSetRestored And Not main._mowactive And Not main.QuickClose) Then
            temporary = True
            main._mowtemp = True
        End If


        Do
            Select Case triggername

                Case Chr(0)
                    addQuotes = True
                    _cachedMatchSet = _
                        RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSet(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                Case vbTab
                    addQuotes = True

                    _cachedMatchSet = _
                        RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSet(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                Case "-"

                    Dim hitSlushHere = False
                    _cachedMatchSet = Nothing

                    If closingQuote = """" Or closingQuote = "'" Then

                    ElseIf lastword.StartsWith("-") Then
                        ' Parameters of the cmdlet, from the local generator.
                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetFromCmdlet(sentence, lastword, exec)
                    Else

                        If sentence.Contains("./") Then
                        End If

                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSet(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)

                        If _cachedMatchSet IsNot Nothing Then
                            If _cachedMatchSet.Length < 2 AndAlso _cachedMatchSet.Length > 0 Then
                                If lastword.StartsWith("-") AndAlso Not _cachedMatchSet(0).StartsWith("-") Then
                                    _cachedMatchSet = Nothing
                                    hitSlushHere = True
                                End If
                            End If
                        End If
                    End If

                    If _cachedMatchSet Is Nothing And Not hitSlushHere Then

                        ' Same hint-file fallback as in the remote version: the first token plus
                        ' ".xml" in the hints folder.
                        Dim commandAndParameters As String() = Regex.Split(sentence, " ")
                        Dim command As String = commandAndParameters(0)
                        Try

                            Dim appfolder As String = cGetFolder.GetAppFolder(PermissionChecker.FolderType.Hints)
                            Dim hintpath As String = System.IO.Path.Combine(appfolder, command & ".xml")
                            If FileIO.FileSystem.FileExists(hintpath) Then

                                Dim db As DataSet = CreateUniversalDatabase("hinttable", New String() {"option", "description"})
                                db.ReadXml(hintpath)
                                Dim Rows As DataRowCollection = db.Tables("hinttable").Rows
                                ReDim _cachedMatchSet(Rows.Count - 1)
                                Dim count As Integer = 0
                                For Each row As DataRow In Rows
                                    _cachedMatchSet(count) = row("option").ToString & vbTab & row("description").ToString
                                    count += 1
                                Next
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                Case "."
                    _cachedMatchSet = Nothing
                    If closingQuote = """" Or closingQuote = "'" Then
                        _cachedMatchSet = Nothing
                    Else
                        _cachedMatchSet = _
                            RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSet(sentence, lastword, exec, Globalization.CultureInfo.CurrentCulture, (replacementIndexOut = 0), addQuotes)
                        If _cachedMatchSet IsNot Nothing Then

                            If _cachedMatchSet.Length = 1 AndAlso _cachedMatchSet(0).Length < 4 Then
                                _cachedMatchSet = Nothing

                                If ((lastword = ").") = True) And False Then
                                End If

                            ElseIf _cachedMatchSet.Length > 0 Then

                                Dim firstpath As String = _cachedMatchSet(0).ToLower
                                If firstpath.StartsWith("&") Then
                                    _cachedMatchSet = Nothing
                                Else
                                    Dim fps = exec.ExecuteCommandAndGetResultAsString("resolve-path " & PSEditorControl.QuotePSLiteral(firstpath))

                                    If fps IsNot Nothing Then
                                        _cachedMatchSet = Nothing
                                    End If
                                End If
                            End If


                        End If
                    End If

            End Select

            If _cachedMatchSet Is Nothing Then

                If sentence.LastIndexOf("=") > 0 Then
                    sentence = sentence.Substring(sentence.LastIndexOf("=") + 1).Trim
                Else
                    Exit Do

                End If
            End If

        Loop Until _cachedMatchSet IsNot Nothing

        _addQuotes = addQuotes

        If temporary Then
            temporary = False

        End If

        Return _cachedMatchSet
    End Function

#End Region

    ''' <summary>
    ''' Builds a DataTable named tablename with one String column per entry in fields and adds it to
    ''' database, creating a new DataSet when none is passed. Because database is ByRef, the
    ''' caller's variable then points at that new set. Adding a second table with the same name to
    ''' one DataSet throws.
    ''' </summary>
    Function CreateUniversalDatabase(ByVal tablename As String, ByVal fields As String(), Optional ByRef database As DataSet = Nothing) As DataSet
        If database Is Nothing Then
            database = New DataSet
        End If

        Dim table As New DataTable(tablename)
        For Each field In fields
            Dim column As New DataColumn(field, Type.GetType("System.String"))
            table.Columns.Add(column)
        Next
        database.Tables.Add(table)

        Return database
    End Function
End Class
