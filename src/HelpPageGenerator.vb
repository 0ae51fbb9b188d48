' Builds HTML help pages for PowerShell commands, about_ topics, providers and WMI classes, plus a
' numbered search-result page. Each page is assembled in the shared _strBuffer: the page method
' clears it, calls WriteHeader, appends the body through the BufferWrite* helpers and usually
' WriteFooter, then writes the buffer to a UTF-16 file and clears it again. Every page method
' except CreateSearchResult checks the busy flag and does its buffer work inside SyncLock on
' reentry1, so two pages are never built into the buffer together. The Create methods return the
' path of the file they wrote, a single link instead of the results page, or Nothing when no page
' could be produced.
Imports System.Collections.ObjectModel
Imports System.Management
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Text
Imports System.Web

Class HelpPageGenerator

    ''' <summary>
    ''' Used to sync so coming keystrokes are not taken into account
    ''' </summary>
    Private Shared busy As Boolean = False
    ''' <summary>
    ''' Lock object for every section that touches busy and _strBuffer. The Create methods read busy
    ''' before taking this lock, so a call that sees another page in progress returns Nothing
    ''' instead of waiting.
    ''' </summary>
    Private Shared reentry1 As New Object
    ''' <summary>
    ''' The one buffer all page writers append to. Because it is shared, only one page can be in
    ''' progress at a time, and each Create method sets Length to 0 before building and after
    ''' writing so no text leaks into the next page.
    ''' </summary>
    Private Shared _strBuffer As New StringBuilder

    ''' <summary>
    ''' Runs cmd as a single pipeline in the given runspace and returns the first output object's
    ''' base value as a string. Later output objects are ignored. The help commands pipe into
    ''' Out-String, which emits the whole text as one string, so the first object holds everything.
    ''' No output at all gives Nothing, which the callers' s = "" tests also treat as empty.
    ''' </summary>
    Private Shared Function ExecuteReturnString(ByVal runspace As Runspace, ByVal cmd As String) As String
        Dim result As Collection(Of PSObject) = runspace.CreatePipeline(cmd).Invoke()

        If result Is Nothing Then
            Return Nothing
        End If
        If result.Count = 0 Then
            Return Nothing
        End If
        Return result(0).BaseObject.ToString()

    End Function

    ''' <summary>
    ''' Doubles every single-quote character so the text can sit inside a single-quoted PowerShell
    ''' string. For example, O'Neil becomes O''Neil, and the command receives the literal O'Neil.
    ''' Nothing comes back unchanged.
    ''' </summary>
    Private Shared Function EscapeSingleQuoted(ByVal text As String) As String
        If text Is Nothing Then Return text
        ' The list holds the apostrophe and four other single-quote characters that PowerShell
        ' also accepts as quote delimiters. Each of them is doubled so none of them can end the
        ' string early.
        For Each q As Char In New Char() {"'"c, ChrW(&H2018), ChrW(&H2019), ChrW(&H201A), ChrW(&H201B)}
            text = text.Replace(q.ToString, q.ToString & q.ToString)
        Next
        Return text
    End Function

    ''' <summary>
    ''' Starts a page: XML declaration, XHTML doctype, the html and head elements with the title and
    ''' two stylesheet links, and an open body element. Every page method calls this first, right
    ''' after the buffer is cleared. The page is closed later by WriteFooter, or by the explicit
    ''' closing tags in CreateSearchResult.
    ''' </summary>
    Friend Shared Sub WriteHeader(ByVal title As String)
        ' The declared UTF-16 encoding matches the Encoding.Unicode StreamWriter that every page
        ' method uses to save the buffer.
        BufferWriteLineNoEncode("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-16" & Chr(34) & "?>")
        BufferWriteLineNoEncode("<!DOCTYPE html PUBLIC " & Chr(34) & "-//W3C//DTD XHTML 1.0 Strict//EN" & Chr(34) & " " & Chr(34) & "http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd" & Chr(34) & ">")
        BufferWriteLineNoEncode("<html xmlns:MadCap=" & Chr(34) & "http://www.madcapsoftware.com/Schemas/MadCap.xsd" & Chr(34) & " MadCap:lastBlockDepth=" & Chr(34) & "5" & Chr(34) & " MadCap:lastHeight=" & Chr(34) & "150" & Chr(34) & " MadCap:lastWidth=" & Chr(34) & "762" & Chr(34) & " >")
        BufferWriteLineNoEncode("<head>")
        ' The title is inserted without encoding. CreateSearchResult encodes its title before
        ' passing it. The other callers pass command, class or topic names as they are.
        BufferWriteLineNoEncode("<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=Windows-1252" & Chr(34) & " /><title>" & title & "</title>")
        BufferWriteLineNoEncode("<link href=" & Chr(34) & "basic.css" & Chr(34) & " rel=" & Chr(34) & "stylesheet" & Chr(34) & " />")
        BufferWriteLineNoEncode("<link href=" & Chr(34) & "Melretro Table Stylesheet.css" & Chr(34) & " rel=" & Chr(34) & "stylesheet" & Chr(34) & " />")
        BufferWriteLineNoEncode("</head>")
        BufferWriteLineNoEncode("<body class=" & Chr(34) & "NewPage" & Chr(34) & ">")
    End Sub

    ''' <summary>
    ''' Ends a page with a promotional block and a row of footer links, then closes body and html.
    ''' The command, provider and WMI pages finish with this. The search-result page closes its tags
    ''' itself and gets no footer.
    ''' </summary>
    Friend Shared Sub WriteFooter()
        BufferWriteLineNoEncode("<div class=" & Chr(34) & "LearnMore" & Chr(34) & ">")
        BufferWriteLineNoEncode("<p>PowerShellPlus is an advanced development environment for Windows PowerShell. <a class=" & Chr(34) & "LearnMore" & Chr(34) & " href=" & Chr(34) & "http://www.melretro.example/Products/PowerShell/PowerShell-Plus/" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">Learn&#160;more</a> &gt; &gt;</p>")
        BufferWriteLineNoEncode("</div>")

        BufferWriteLineNoEncode("<p class=" & Chr(34) & "MelretroFooter" & Chr(34) & "><a class=" & Chr(34) & "MelretroFooter" & Chr(34) & " href=" & Chr(34) & "http://www.melretro.example/Content/Products.aspx" & Chr(34) & " _target=" & Chr(34) & "_blank" & Chr(34) & ">Product</a> | <a href=" & Chr(34) & "http://www.melretro.example/Action/Downloads.aspx" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Downloads</a> | <a href=" & Chr(34) & "http://www.melretro.example/Action/Purchase.aspx" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Purchase</a> | <a href=" & Chr(34) & "http://www.melretro.example/Support/" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Support</a> |&#160;<a href=" & Chr(34) & "http://www.melretro.example/Content/Resources.aspx" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Resources</a> | <a href=" & Chr(34) & "http://www.melretro.example/News/" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">News</a> | <a href=" & Chr(34) & "http://www.melretro.example/About-Us/" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">About Us</a> | <a href=" & Chr(34) & "http://www.melretro.example/Action/Show.aspx?&amp;ThisList=Quotes" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Customers</a> | <a href=" & Chr(34) & "http://www.melretro.example/Partners/" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & " class=" & Chr(34) & "MelretroFooter" & Chr(34) & ">Partners</a></p>")

        BufferWriteLineNoEncode("</body>")
        BufferWriteLineNoEncode("</html>")
    End Sub

    ''' <summary>
    ''' Writes searchresult.htm into the man-pages folder. The page holds numbered links in up to
    ''' four sections: a suggested topic, the rows of hc (which need Name and Link columns),
    ''' references from help descriptions and file names, and WMI classes. count numbers the links
    ''' across all sections, and lastLink remembers the newest one. When exactly one link was
    ''' written, that link is returned so the caller can open it directly. Otherwise the results
    ''' page path is returned. Unlike the other Create methods, this one does not take reentry1 or
    ''' check busy.
    ''' </summary>
    Friend Shared Function CreateSearchResult(ByVal hc As DataTable, ByVal phrase As String) As String
        ' generates a file with multiple links
        _strBuffer.Length = 0
        Dim count As Integer
        Dim srFile As String
        Dim lastLink As String = ""
        count = 0
        Dim words() As String = Nothing
        srFile = IO.Path.Combine(GlobalVars._manpagesfolder, "searchresult.htm")
        ' Append is False, so each search overwrites the previous results page. The file is
        ' written as UTF-16 to match the header.
        Dim hcWriter As System.IO.StreamWriter = New System.IO.StreamWriter(srFile, False, Encoding.Unicode)
        ' The 500-link limit, checked after every link in each section. The later checks use the
        ' literal 500.
        Dim maxRows As Object = 500
        Try

            ' Splitting on spaces means every word, not the whole phrase, is matched against file
            ' names and WMI class names. Doubled spaces make no empty word.
            If phrase.Contains(" ") Then
                ' A phrase made only of spaces gives an empty array here. The file-name check then
                ' matches nothing and the WMI filter below becomes an empty string.
                words = phrase.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Else
                ' ReDim Preserve on the Nothing array creates a one-element array, so a
                ' single-word phrase is handled as words(0) by the same loops.
                ReDim Preserve words(0)
                words(0) = phrase
            End If

            ' Encoded here because WriteHeader inserts the title verbatim. For the phrase a<b the
            ' title becomes Results for &quot;a&lt;b&quot;.
            Dim header As String = "Results for " & HttpUtility.HtmlEncode(Chr(34) & phrase & Chr(34))
            WriteHeader(header)
            Dim success As Boolean

            success = False

            BufferWriteLineNoEncode("<h1 class=" & Chr(34) & "Header1" & Chr(34) & ">Search Results</h1>")

            Dim cmdlet As String
            ' The resolved name is only shown when it differs from the phrase. Substring(6) drops
            ' its first six characters, so a result such as about_Arrays is shown as Arrays. The
            ' suggested link does not set success.
            cmdlet = Components.CodeExpansion.Database.ResolveTopic(phrase, True)
            If (cmdlet <> phrase) Then
                BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">Suggested Reading</h2>")
                count = count + 1
                Dim cmdletFile As String
                cmdletFile = IO.Path.Combine(GlobalVars._manpagesfolder, cmdlet & ".htm")
                lastLink = cmdletFile
                BufferWriteLink("Basic knowledge about " & Chr(34) & cmdlet.Substring(6) & Chr(34), cmdletFile, count)
            End If

            Dim hcHeaderWritten As Boolean = False
            ' Each row of hc becomes one numbered link. The section heading is written once, on
            ' the first row, so an empty table adds no heading.
            For Each hcRow As DataRow In hc.Rows

                If hcHeaderWritten = False Then
                    hcHeaderWritten = True
                    BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">Help Content</h2>")
                End If

                count = count + 1
                ' The phrase is added as a fragment: a Link of c:\help\loops.htm with the phrase
                ' foreach gives c:\help\loops.htm#foreach.
                lastLink = hcRow("Link") & "#" & phrase
                BufferWriteLink(hcRow("Name"), hcRow("Link") & "#" & phrase, count)
                success = True
                If count >= maxRows Then Exit For

            Next

            ' References are searched only while the limit has not been reached by the earlier
            ' sections.
            If count < maxRows Then
                Dim refWriteHeader = False

                ' search in references
                Try
                    ' An in-memory table collects reference hits from both sources so duplicates
                    ' can be found with Select and all hits can be sorted together before they are
                    ' written.
                    Dim manpageHits As DataSet = New DataSet()
                    Dim refsearchHits As Object = New DataTable("RefSearchHits")
                    Dim colName As DataColumn = New DataColumn("Name")
                    colName.DataType = System.Type.GetType("System.String")
                    refsearchHits.Columns.Add(colName)
                    Dim colRef As DataColumn = New DataColumn("Link")
                    colRef.DataType = System.Type.GetType("System.String")
                    refsearchHits.Columns.Add(colRef)
                    Dim colRating As DataColumn = New DataColumn("Rating")
                    colRating.DataType = System.Type.GetType("System.Int32")
                    refsearchHits.Columns.Add(colRating)
                    manpageHits.Tables.Add(refsearchHits)


                    'Search in PowerShell man pages
                    Dim cmdletsWithDescriptionsLike As Object
                    ' Get-Help * is filtered by a -like match on the description. Spaces become
                    ' wildcards, so the phrase get process gives '*get*process*', which needs both
                    ' words in that order with anything between them. Quotes are escaped so the
                    ' phrase cannot end the pattern string.
                    cmdletsWithDescriptionsLike = "Get-Help * | ? { $_.description -like '*" & EscapeSingleQuoted(phrase.Replace(" ", "*")) & "*' } | Select-Object Name"
                    Dim execute As ObjectModel.Collection(Of PSObject) = GlobalVars._mainapp.ExecuteSilent(cmdletsWithDescriptionsLike)
                    For Each result As PSObject In execute
                        Dim cmdletsWithDescriptionslikeString As Object = result.Properties("name").Value
                        Dim row As DataRow = refsearchHits.NewRow()
                        row("Name") = cmdletsWithDescriptionslikeString
                        ' The link points at a page named after the help entry in the man-pages
                        ' folder. Whether that file exists yet is not checked here.
                        row("Link") = GlobalVars._manpagesfolder + "\" + cmdletsWithDescriptionslikeString + ".htm"
                        row("Rating") = 1
                        refsearchHits.Rows.Add(row)
                    Next

                    'search in all other files
                    For Each file As String In System.IO.Directory.GetFiles(GlobalVars._manpagesfolder)

                        Dim name = System.IO.Path.GetFileNameWithoutExtension(file)
                        If Not name.ToLower.StartsWith("wmiclass") Then
                            'check if the file has already been added
                            Dim rows() As DataRow
                            ' Apostrophes are doubled for the DataTable filter syntax. The name
                            ' O'Brien becomes the filter Name='O''Brien'.
                            rows = manpageHits.Tables.Item("RefSearchHits").Select("Name='" & name.Replace("'", "''") & "'")
                            If rows.Length = 0 Then
                                'check if name contains one of the words
                                Dim contains As Boolean = False
                                For Each word As String In words
                                    If name.ToLower.Contains(word.ToLower) Then
                                        contains = True
                                        Exit For
                                    End If
                                Next
                                If contains Then
                                    'add to the result dataset
                                    Dim row As DataRow = refsearchHits.NewRow()
                                    row("Name") = name
                                    row("Link") = file
                                    row("Rating") = 1
                                    refsearchHits.Rows.Add(row)
                                End If
                            End If
                        End If
                    Next

                    'sort the table
                    Dim dv As DataView = New DataView(refsearchHits)
                    ' Sorting by Name mixes both sources alphabetically. ToTable copies the rows
                    ' in that order for the loop below.
                    dv.Sort = String.Format("[Name] ASC")
                    Dim sortedTable As DataTable = dv.ToTable()

                    'add the results 
                    For Each row2 As DataRow In sortedTable.Rows

                        If refWriteHeader = False Then
                            refWriteHeader = True
                            BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">References</h2>")
                        End If
                        count = count + 1
                        lastLink = row2("Link")
                        BufferWriteLink(row2("Name"), row2("Link"), count)
                        success = True

                        If count >= maxRows Then Exit For
                    Next
                Catch ex As System.Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try

            End If

            If count < 500 Then

                Dim wmiWrittenHeader = False
                Try

                    ' try to find matching WMI classes
                    Dim wmi As DataSet = Components.CodeExpansion.Database.GetWMIDatabase()
                    Dim query As String = ""
                    Dim n As Integer = 0
                    ' The words become an OR filter on class names. The words disk drive give Name
                    ' like '*disk*' OR Name like '*drive*', and apostrophes are doubled as in the
                    ' file filter. With no words, the filter is empty and Select returns every
                    ' class row.
                    For Each wft As String In words
                        If n = 0 Then
                            query = query & "Name like '*" & wft.Replace("'", "''") & "*'"
                        Else
                            query = query & " OR Name like '*" & wft.Replace("'", "''") & "*'"
                        End If
                        n = n + 1
                    Next
                    Dim wmiClassfound As DataRow() = wmi.Tables("Classes").Select(query)
                    If wmiClassfound.Length > 0 Then
                        For Each wmiRow As DataRow In wmiClassfound

                            If wmiWrittenHeader = False Then
                                wmiWrittenHeader = True
                                BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">WMI Classes</h2>")
                            End If
                            count = count + 1
                            ' Builds the page name that CreateWMIHelpFile later splits on '-'. The
                            ' class Win32_Disk in namespace root\cimv2 gives
                            ' wmiclass-root_cimv2-Win32_Disk.htm.
                            Dim basename As String = "wmiclass-" & wmiRow("Namespace").ToString.Replace("\", "_") & "-" & wmiRow("Name")
                            Dim file As String = basename & ".htm"
                            Dim details As String = GlobalVars._manpagesfolder & "\" & file
                            lastLink = details
                            BufferWriteLink(wmiRow("Name"), details, count)
                            success = True

                            If count >= maxRows Then Exit For
                        Next
                    End If
                Catch ex As System.Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            End If

            If count > 500 Then
                BufferWriteParagraph("Search limit of 500 exceeded, revise search words...")
            End If
            ' success is set only by links from hc, the references or WMI. A page that shows only
            ' the suggested topic still gets the no-match paragraph.
            If Not success Then
                BufferWriteParagraph("No file matched your query " & Chr(34) & phrase & Chr(34) & ".")
            End If

            ' The page is closed directly rather than through WriteFooter, so the results page has
            ' no footer block.
            BufferWriteLineNoEncode("</body>")
            BufferWriteLineNoEncode("</html>")

        Catch ex As Exception
            ' Any other failure is logged. The buffer is still written below, so the file keeps
            ' whatever was built before the error.
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

        ' The buffer is written and cleared even after an error, so the next page starts empty.
        hcWriter.Write(_strBuffer)
        hcWriter.Close()
        _strBuffer.Length = 0

        ' A single hit is opened directly. With only an hc row, the caller receives that row's
        ' link including its #phrase fragment.
        If count = 1 Then
            Return lastLink
        End If

        Return srFile

    End Function

    ''' <summary>
    ''' Adds to the caller's Rating, which is not reset here, once for every pair of an entry in
    ''' words and an equal space-separated piece of phrase. The match is case-sensitive and exact.
    ''' Returns True when Rating equals the number of words. For words {get, item}, phrase get child
    ''' item and Rating 0, Rating ends at 2 and the result is True. A repeated piece counts each
    ''' time: words {a, b} with phrase a a also reaches 2.
    ''' </summary>
    Friend Shared Function ContainsWords(ByVal words() As String, ByVal phrase As String, ByRef Rating As Integer) As Boolean

        Dim result As Boolean = False

        For wd As Integer = 0 To words.Length - 1
            ' The phrase is split again on every pass. Each piece is compared against the current
            ' word.
            For pd As Integer = 0 To phrase.Split(" ").Length - 1
                Dim phraseword As String = phrase.Split(" ")(pd)
                If phraseword = words(wd) Then
                    Rating = Rating + 1
                End If
            Next
        Next
        If Rating = words.Length Then result = True
        Return result

    End Function

    ''' <summary>
    ''' Builds the page for one WMI class. helpfile must be named wmiclass-namespace-class, the form
    ''' CreateSearchResult produces. The class is loaded with amended qualifiers, and the page lists
    ''' name, namespace, description, sample commands, related classes, properties and methods.
    ''' Returns helpfile, or Nothing when busy, when the name does not split into three parts, or
    ''' when the class cannot be loaded.
    ''' </summary>
    Friend Shared Function CreateWMIHelpFile(ByVal cmdletname As String, ByVal helpfile As String) As String
        If busy Then Return Nothing
        Dim name As String = IO.Path.GetFileNameWithoutExtension(helpfile)
        ' The name must split into exactly three parts. A namespace or class containing '-' gives
        ' a different count, and the method returns Nothing.
        Dim wmiinfo As String() = name.Split("-")
        If Not wmiinfo.Length = 3 Then Return Nothing

        SyncLock reentry1
            busy = True
            _strBuffer.Length = 0

            Dim obj As ManagementClass = Nothing
            Dim options As ObjectGetOptions

            Try
                options = New ObjectGetOptions
                ' A one-second timeout bounds the class lookup. Amended qualifiers make the
                ' Description qualifiers on the class, its properties and its methods available
                ' for the page.
                options.Timeout = New TimeSpan(0, 0, 1)
                options.UseAmendedQualifiers = True
                ' Underscores go back to backslashes, so root_cimv2 becomes the scope root\cimv2.
                obj = New ManagementClass(New ManagementScope(wmiinfo(1).Replace("_", "\")), New ManagementPath(wmiinfo(2)), options)
            Catch ex As Exception
                ' Clearing helpfile marks the failure. obj stays Nothing, so nothing is written
                ' and the method returns Nothing.
                helpfile = Nothing
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            Try
                If Not obj Is Nothing Then
                    Dim htmlFileWriter As System.IO.StreamWriter = New System.IO.StreamWriter(helpfile, False, Encoding.Unicode)

                    Dim title As String = wmiinfo(2)
                    WriteHeader(title)
                    BufferWriteLineNoEncode("<h1 class=" & Chr(34) & "Heading1" & Chr(34) & ">" & title & "</h1>")
                    BufferWriteHeader("Name")
                    BufferWriteParagraph(wmiinfo(2))
                    BufferWriteHeader("Namespace")
                    BufferWriteParagraph(wmiinfo(1).Replace("_", "\"))
                    BufferWriteHeader("Description")
                    Dim strdescr As String = "(no description available)"
                    Try
                        ' The qualifier name is compared case-insensitively and then read through
                        ' the indexer. If no description qualifier is found, the placeholder text
                        ' stays.
                        If obj.Qualifiers.Count > 0 Then
                            For Each qual As QualifierData In obj.Qualifiers
                                Select Case qual.Name.ToLower
                                    Case "description"
                                        strdescr = obj.Qualifiers("Description").Value.ToString
                                        Exit For
                                End Select
                            Next
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    BufferWriteParagraph(strdescr)

                    BufferWriteHeader("Examples")
                    BufferWriteParagraph("The following examples are automatically generated. Before you execute WMI queries, make sure you understand what exactly you are asking for. Once a WMI query is executing, there is no way PowerShell can interrupt it. If for example you were querying all files on your computer, the query may take a very long time in which PowerShell (and PowerShelPlus) cannot respond.")
                    BufferWriteParagraph("Retrieving all instances of " & wmiinfo(2) & " and listing selected properties:")
                    ' Get-WmiObject defaults to root\cimv2, so the first two samples for that
                    ' namespace omit -namespace. Other namespaces need it. The later samples
                    ' always name the namespace.
                    If wmiinfo(1).ToLower = "root_cimv2" Then

                        BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                        BufferWriteCodeParagraph("Get-WMIObject " & wmiinfo(2))
                        BufferWriteLineNoEncode("</div>")

                        BufferWriteParagraph("Retrieving all instances of " & wmiinfo(2) & " and listing all properties:")

                        BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                        BufferWriteCodeParagraph("Get-WMIObject " & wmiinfo(2) & " | Format-List *")
                        BufferWriteLineNoEncode("</div>")

                    Else

                        BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                        BufferWriteCodeParagraph("Get-WMIObject " & wmiinfo(2) & " -namespace " & wmiinfo(1).Replace("_", "\"))
                        BufferWriteLineNoEncode("</div>")

                        BufferWriteParagraph("Retrieving all instances of " & wmiinfo(2) & " and listing all properties:")

                        BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                        BufferWriteCodeParagraph("Get-WMIObject " & wmiinfo(2) & " -namespace " & wmiinfo(1).Replace("_", "\") & " | Format-List *")
                        BufferWriteLineNoEncode("</div>")

                    End If

                    BufferWriteParagraph("Storing results in a variable for later use:")

                    BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                    BufferWriteCodeParagraph("$result = @(Get-WMIObject " & wmiinfo(2) & " -namespace " & wmiinfo(1).Replace("_", "\") & "); $result.Count")
                    BufferWriteLineNoEncode("</div>")


                    BufferWriteParagraph("Accessing an individual instance by index and listing all available properties:")
                    BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                    BufferWriteCodeParagraph("$result = @(Get-WMIObject " & wmiinfo(2) & " -namespace " & wmiinfo(1).Replace("_", "\") & "); $result[0] | Format-List *")
                    BufferWriteLineNoEncode("</div>")


                    Try
                        If obj.GetRelatedClasses.Count > 0 Then
                            BufferWriteHeader("Related Classes")
                            ' The key is namespace, a tab, then class name. The dictionary both
                            ' drops duplicate related classes and sorts them by namespace first,
                            ' then by class.
                            Dim classes As New SortedDictionary(Of String, Boolean)
                            For Each rel As ManagementBaseObject In obj.GetRelatedClasses
                                Dim path As String = rel.ClassPath.NamespacePath & vbTab & rel.ClassPath.ClassName
                                If Not classes.ContainsKey(path) Then
                                    classes.Add(path, True)
                                End If
                            Next
                            For Each rel As String In classes.Keys
                                Dim namespace_class As String() = rel.Split(vbTab)
                                ' The link follows the same wmiclass-namespace-class.htm pattern
                                ' in the same folder, so opening it leads back to this method for
                                ' the related class.
                                BufferWriteLink(namespace_class(1), IO.Path.GetDirectoryName(helpfile) & "\wmiclass-" & namespace_class(0).Replace("\", "_") & "-" & namespace_class(1) & ".htm")
                            Next
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try


                    BufferWriteHeader("Properties")
                    ' Properties and methods each become a two-column table, or (none) when the
                    ' class has none. The description lookup is the same as for the class itself.
                    If obj.Properties.Count = 0 Then
                        BufferWriteParagraph("(none)")
                    Else
                        BufferWriteTableStart("Property", "Description")
                        For Each mgmtProp As PropertyData In obj.Properties
                            strdescr = "(no description available)"
                            If mgmtProp.Qualifiers.Count > 0 Then
                                For Each qual As QualifierData In mgmtProp.Qualifiers
                                    Select Case qual.Name.ToLower
                                        Case "description"
                                            strdescr = mgmtProp.Qualifiers("Description").Value.ToString
                                            Exit For
                                    End Select
                                Next
                            End If
                            BufferWriteTableRow(mgmtProp.Name, strdescr)
                        Next
                        BufferWriteTableEnd()
                    End If

                    BufferWriteHeader("Methods")

                    If obj.Methods.Count = 0 Then
                        BufferWriteParagraph("(none)")
                    Else
                        BufferWriteTableStart("Method", "Description")
                        For Each mgmtMethod As MethodData In obj.Methods
                            strdescr = "(no description available)"
                            If mgmtMethod.Qualifiers.Count > 0 Then
                                For Each qual As QualifierData In mgmtMethod.Qualifiers
                                    Select Case qual.Name.ToLower
                                        Case "description"
                                            strdescr = mgmtMethod.Qualifiers("Description").Value.ToString
                                            Exit For
                                    End Select
                                Next
                            End If
                            BufferWriteTableRow(mgmtMethod.Name, strdescr)
                        Next
                        BufferWriteTableEnd()
                    End If

                    WriteFooter()
                    ' The footer is added before writing, and the buffer is cleared afterwards for
                    ' the next page.
                    htmlFileWriter.Write(_strBuffer)

                    htmlFileWriter.Close()
                    _strBuffer.Length = 0
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            ' busy is cleared inside the lock whether or not the page was written. All exceptions
            ' above are caught, so this line is always reached.
            busy = False
        End SyncLock

        Return helpfile

    End Function

    ''' <summary>
    ''' Renders a provider's full Get-Help text as a page. The first locked section only fetches the
    ''' text, from the given runspace or from Database.runspaceHelp. Empty output produces a stub
    ''' page saying no help is provided. Otherwise a second locked section converts the text line by
    ''' line. Returns helpfile unless busy was set on entry.
    ''' </summary>
    Friend Shared Function CreateProviderHelpFile(ByVal name As String, ByVal helpfile As String, Optional ByRef runspace As Runspace = Nothing, Optional ByVal isCmdLet As Boolean = True) As String

        Dim lineNumber As Integer = 0

        Dim s As String = ""
        If busy Then Return Nothing

        Dim cmd As String
        SyncLock reentry1
            busy = True
            _strBuffer.Length = 0

            Try

                ' The 2000-column width keeps Out-String from wrapping long help lines, so each
                ' source line stays one line in the page.
                cmd = "Get-Help '" & EscapeSingleQuoted(name) & "' -full | Out-String -width 2000"

                If runspace Is Nothing Then
                    s = ExecuteReturnString(Components.CodeExpansion.Database.runspaceHelp, cmd)
                Else
                    s = ExecuteReturnString(runspace, cmd)
                End If

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            busy = False

        End SyncLock


        ' In Visual Basic, Nothing compares equal to "", so both a failed fetch and a command with
        ' no output lead to the stub page.
        If s = "" Then

            ' let the user open the window anyway
            Dim htmlFileWriterNF As System.IO.StreamWriter = New System.IO.StreamWriter(helpfile, False, Encoding.Unicode)
            Try
                Dim title As String = name
                WriteHeader(title)
                BufferWriteLineNoEncode("<h1 class=" & Chr(34) & "Heading1" & Chr(34) & ">" & title & "</h1>")
                BufferWriteParagraph("Help is not provided by the manufacturer of this provider.")
                WriteFooter()
                htmlFileWriterNF.Write(_strBuffer)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            htmlFileWriterNF.Close()

            Return helpfile

        End If

        SyncLock reentry1
            busy = True

            Try

                Dim htmlFileWriter As System.IO.StreamWriter = New System.IO.StreamWriter(helpfile, False, Encoding.Unicode)

                Try


                    Dim title As String = name
                    WriteHeader(title)
                    BufferWriteLineNoEncode("<h1 class=" & Chr(34) & "Heading1" & Chr(34) & ">" & title & "</h1>")

                    Dim cmdletstarted As Boolean = False
                    Dim parameterstarted As Boolean = False

                    ' The text is split at carriage returns. Removing every CR and LF then leaves
                    ' one source line per loop pass.
                    For Each line As String In s.Split(Chr(13))

                        lineNumber += 1
                        line = line.Replace(Chr(13), "").Replace(Chr(10), "")
                        If line.StartsWith(Chr(10)) Then
                            line = line.Substring(1)
                        End If

                        ' A line equal to its upper-case form is treated as a section heading.
                        ' This covers NAME and DESCRIPTION, and also lines without letters such as
                        ' rows of dashes.
                        If line = line.ToUpper Then
                            parameterstarted = True
                        Else
                            parameterstarted = False
                        End If

                        If line.Trim = "" Then
                            ' nothing to display
                            Continue For
                        End If

                        ' Routing rules: tab-indented lines and lines with lower-case letters
                        ' become typedtext paragraphs, or an h3 heading when they contain TASK:.
                        ' All-upper-case lines become h2 headings unless they start with a space,
                        ' in which case they stay typedtext. For example, DESCRIPTION becomes an
                        ' h2, while "    NAME" stays a paragraph.
                        If line.StartsWith(vbTab) OrElse Not parameterstarted Then
                            If line.StartsWith(vbTab) Then
                                Try
                                    ' Tabs become eight spaces, and spaces then become &#160;, so
                                    ' column alignment survives HTML whitespace collapsing.
                                    line = line.Replace(vbTab, "        ")
                                    BufferWriteLineNoEncode("<p class=" & Chr(34) & "typedtext" & Chr(34) & ">")
                                    ' HtmlEncode runs before the spaces are replaced, so the
                                    ' &#160; entities added here are not encoded a second time.
                                    BufferWriteLineNoEncode(HttpUtility.HtmlEncode(line).Replace(" ", "&#160;"))
                                    BufferWriteLineNoEncode("</p>")
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                End Try
                            Else
                                If line.Contains("TASK:") Then
                                    BufferWriteLineNoEncode("<h3 class=" & Chr(34) & "Heading3" & Chr(34) & ">" & HttpUtility.HtmlEncode(line).Replace(" ", "&#160;") & "</h3>")
                                Else
                                    BufferWriteLineNoEncode("<p class=" & Chr(34) & "typedtext" & Chr(34) & ">")
                                    BufferWriteLineNoEncode(HttpUtility.HtmlEncode(line).Replace(" ", "&#160;"))
                                    BufferWriteLineNoEncode("</p>")
                                End If
                            End If
                        Else
                            ' Substring(0, 1) always has a character here, because blank lines
                            ' were skipped above.
                            If line = line.ToUpper And Not line.Substring(0, 1) = " " Then
                                BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">" & HttpUtility.HtmlEncode(line).Replace(" ", "&#160;") & "</h2>")
                            Else
                                BufferWriteLineNoEncode("<p class=" & Chr(34) & "typedtext" & Chr(34) & ">")
                                BufferWriteLineNoEncode(HttpUtility.HtmlEncode(line).Replace(" ", "&#160;"))
                                BufferWriteLineNoEncode("</p>")
                            End If
                        End If

                    Next

                    WriteFooter()

                    htmlFileWriter.Write(_strBuffer)

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try

                htmlFileWriter.Close()
                _strBuffer.Length = 0

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            busy = False

        End SyncLock

        Return helpfile

    End Function


    ''' <summary>
    ''' Builds a command or about_ topic page. The first locked section resolves the name through
    ''' GetCmdletInfo, which may rename the page to the resolved command or topic. When parsed
    ''' information exists, a structured page is written. Otherwise the Get-Help text is fetched and
    ''' converted. Returns the final helpfile path, or Nothing when busy, when the completion status
    ''' reports a failure, or when neither parsed information nor help text exists.
    ''' </summary>
    Friend Shared Function CreateHelpFile(ByVal cmdletname As String, ByVal helpfile As String, Optional ByRef runspace As Runspace = Nothing, Optional ByVal isCmdLet As Boolean = True) As String

        Dim s As String = ""
        If busy Then Return Nothing

        Dim completionStatus As PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus
        Dim cmdlet As PSP.Components.CodeExpansion.ParseCmdletInfo = Nothing
        completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.ok

        SyncLock reentry1

            Dim cmd As String
            busy = True

            Try

                ' check for shorter name

                If Not cmdletname.ToLower.StartsWith("about_") Then
                    ' about_ names skip this lookup and go straight to the text path.
                    ' completionStatus is passed in and tested afterwards, and it stays ok unless
                    ' the call changes it.
                    cmdlet = PSP.Components.CodeExpansion.ExpansionFactory.GetCmdletInfo(cmdletname, completionStatus, runspace, isCmdLet)
                    If Not cmdlet Is Nothing Then
                        ' A lookup that resolves to an about_ topic switches to that topic's text
                        ' help. A result named about_Arrays renames the page to about_Arrays.htm
                        ' in the same folder and discards the parsed information.
                        If cmdlet.name.ToLower.StartsWith("about_") Then
                            cmdletname = cmdlet.name
                            helpfile = IO.Path.Combine(IO.Path.GetDirectoryName(helpfile), cmdletname & ".htm")
                            cmdlet = Nothing
                        End If
                    End If
                End If

                ' The text help is fetched only when there is no parsed information and the
                ' pipeline did not fail. Without a runspace, the command runs through
                ' GlobalVars._mainapp.
                If cmdlet Is Nothing AndAlso Not completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.pipelinefailed Then

                    cmd = "Get-Help '" & EscapeSingleQuoted(cmdletname) & "' -full | Out-String -width 2000"

                    If runspace Is Nothing Then
                        s = GlobalVars._mainapp.ExecuteSilentReturnString(cmd)
                    Else
                        s = ExecuteReturnString(runspace, cmd)
                    End If

                ElseIf completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.ok And Not cmdlet Is Nothing Then
                    ' if the target of the alias is an alias the help should display the original cmdlet name,
                    'so display the root cmdlet name

                    cmdletname = cmdlet.name
                    ' Renaming the file to the resolved name stores an alias's page under its
                    ' command. The alias gci in the folder c:\help gives
                    ' c:\help\Get-ChildItem.htm.
                    helpfile = IO.Path.Combine(IO.Path.GetDirectoryName(helpfile), cmdletname & ".htm")

                End If

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            busy = False

        End SyncLock


        ' The pipelinefailed and err statuses end the call with Nothing, and no file is written.
        If completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.pipelinefailed Then
            busy = False
            Return Nothing
        ElseIf completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.err Then
            busy = False
            Return Nothing
        End If

        ' What remains is the case with no parsed information and no text (Nothing counts as "").
        ' No page is written.
        If completionStatus = PSP.Components.CodeExpansion.ExpansionFactory.CompletionStatus.err And s = "" OrElse (cmdlet Is Nothing AndAlso s = "") Then
            ' no help found
            busy = False
            Return Nothing
        End If

        SyncLock reentry1
            busy = True
            _strBuffer.Length = 0

            Try

                Dim htmlFileWriter As System.IO.StreamWriter = New System.IO.StreamWriter(helpfile, False, Encoding.Unicode)

                Try


                    Dim title As String
                    ' Commands from snap-ins outside the microsoft.powershell family and ordinary
                    ' commands keep their name as title. about_ topics lose the prefix, and their
                    ' underscores become spaces: about_Execution_Policies becomes Execution
                    ' Policies.
                    If Not cmdlet Is Nothing AndAlso Not cmdlet.Snapin Is Nothing AndAlso Not cmdlet.Snapin.Name.ToLower.StartsWith("microsoft.powershell") Then
                        title = cmdletname
                    ElseIf cmdletname.ToLower.StartsWith("about_") Then
                        title = cmdletname.Substring(6).Replace("_", " ")
                    Else
                        title = cmdletname
                    End If

                    WriteHeader(title)
                    BufferWriteLineNoEncode("<h1 class=" & Chr(34) & "Heading1" & Chr(34) & ">" & title & "</h1>")

                    If cmdlet Is Nothing Then

                        Dim descriptionstarted As Boolean = False
                        Dim parameterstarted As Boolean = False


                        ' Text help rendering. Blank lines become breaks, indented or mixed-case
                        ' lines go into one lazily opened typedtext paragraph, help about_ lines
                        ' become code boxes, and unindented all-upper-case lines become h2
                        ' headings. An all-upper-case line that starts with a space matches
                        ' neither branch and writes nothing.
                        For Each line As String In s.Split(Chr(13))
                            line = line.Replace(Chr(13), "").Replace(Chr(10), "")
                            If line.StartsWith(Chr(10)) Then
                                line = line.Substring(1)
                            End If
                            ' Removes three characters of indentation: an eight-space indent
                            ' becomes five spaces and still counts as indented below, while a
                            ' four-space indent leaves one leading space.
                            If line.StartsWith("    ") Then
                                line = line.Substring(3)
                            End If
                            If line = line.ToUpper Then
                                parameterstarted = True
                            Else
                                parameterstarted = False
                            End If

                            ' Each blank line becomes a break. The replacements after the footer
                            ' target runs of these breaks.
                            If line.Trim = "" Then
                                ' nothing to display
                                BufferWriteLineNoEncode("<br />")
                            ElseIf line.StartsWith(Chr(32) & Chr(32) & Chr(32) & Chr(32)) OrElse line.StartsWith(vbTab) OrElse Not parameterstarted Then
                                ' The paragraph is opened only when the first text line arrives.
                                ' It is closed before a code box or heading, and once more after
                                ' the loop.
                                If Not descriptionstarted Then
                                    descriptionstarted = True
                                    BufferWriteLineNoEncode("<p class=" & Chr(34) & "typedtext" & Chr(34) & ">")
                                End If
                                ' A help about_ line is shown in a code box outside the paragraph.
                                ' The next text line opens a new paragraph.
                                If line.Trim.StartsWith("help about_") Then
                                    If descriptionstarted Then
                                        BufferWriteLineNoEncode("</p>")
                                        descriptionstarted = False
                                    End If
                                    BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">" & HttpUtility.HtmlEncode(line) & "</div>")
                                Else
                                    If (line.StartsWith(vbTab)) Then
                                        Try
                                            ' Tabs become five spaces here, where the provider
                                            ' page uses eight, before spaces are turned into
                                            ' &#160; to keep the alignment.
                                            line = line.Replace(vbTab, "     ")
                                            BufferWriteLineNoEncode(HttpUtility.HtmlEncode(line).Replace(" ", "&#160;"))
                                            BufferWriteLineNoEncode("<br />")
                                        Catch ex As Exception
                                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                                        End Try
                                    Else
                                        BufferWriteLineNoEncode(HttpUtility.HtmlEncode(line).Replace(" ", "&#160;"))
                                        BufferWriteLineNoEncode("<br />")
                                    End If
                                End If
                            Else
                                If line = line.ToUpper And Not line.Substring(0, 1) = " " Then
                                    If descriptionstarted Then
                                        descriptionstarted = False
                                        BufferWriteLineNoEncode("</p>")
                                    End If
                                    BufferWriteLineNoEncode("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">" & HttpUtility.HtmlEncode(line) & "</h2>")
                                End If
                            End If

                        Next
                        If descriptionstarted Then
                            descriptionstarted = False
                            BufferWriteLineNoEncode("</p>")
                        End If

                    Else

                        ' Structured rendering order: name, synopsis, a snap-in requirement for
                        ' snap-ins outside the microsoft.powershell family, examples, description,
                        ' parameters, related links, then snap-in and module details when present.
                        BufferWriteHeader("Name")
                        BufferWriteParagraph(cmdlet.name)

                        BufferWriteHeader("Synopsis")
                        BufferWriteParagraph(cmdlet.synopsis)

                        If Not cmdlet.Snapin Is Nothing AndAlso Not cmdlet.Snapin.Name.ToLower.StartsWith("microsoft.powershell") Then
                            BufferWriteHeader("Requirements")
                            BufferWriteParagraph("requires Snap-In " & cmdlet.Snapin.Name & ":")
                            BufferWriteLineNoEncode("<div class=" & Chr(34) & "codebox" & Chr(34) & ">")
                            BufferWriteCodeParagraph("Add-PSSnapin " & cmdlet.Snapin.Name)
                            BufferWriteLineNoEncode("</div>")
                        End If


                        Dim ecount As Integer = 0
                        If cmdlet.examples.Count > 0 Then
                            ' Whether to write the Examples heading is decided from the first
                            ' example only: it needs code, or a header that is not empty and does
                            ' not start with dashes.
                            If Not cmdlet.examples(0).Code = "" Or
                                (Not cmdlet.examples(0).Header Is Nothing AndAlso Not cmdlet.examples(0).Header = "" AndAlso Not cmdlet.examples(0).Header.StartsWith("---")) Then
                                BufferWriteHeader("Examples")
                            End If

                        End If
                        For Each example As PSP.Components.CodeExpansion.ParseExample In cmdlet.examples
                            ecount = ecount + 1


                            ' Headers starting with --- are separator lines and are dropped. Other
                            ' headers are written as a paragraph even when the example has no
                            ' code.
                            If Not example.Header Is Nothing AndAlso Not example.Header.StartsWith("---") Then
                                BufferWriteParagraph(example.Header)
                            End If

                            ' ecount grows for every example, including those without code. If the
                            ' second example has no code lines, the third is still headed Example
                            ' 3.
                            If example.Codelines.Count > 0 Then

                                BufferWriteHeader2(HttpUtility.HtmlEncode("Example " & ecount))

                                BufferWriteLineNoEncode("<p class=" & Chr(34) & "codebox" & Chr(34) & ">")
                                For Each codeline As String In example.Codelines
                                    BufferWriteCodeParagraph(codeline)
                                Next
                                BufferWriteLineNoEncode("</p>")

                                If Not example.Remarks Is Nothing AndAlso example.Remarks.Count > 0 Then
                                    BufferWriteParagraph(example.Remarks)
                                    BufferWriteLineNoEncode("<br /><br />")
                                End If

                            End If

                        Next

                        If Not (cmdlet.description Is Nothing) Then
                            BufferWriteHeader("Description")
                            BufferWriteParagraph(cmdlet.description)
                        End If

                        If cmdlet.parameters.Count > 0 Then
                            BufferWriteHeader("Parameters")
                            For Each param As PSP.Components.CodeExpansion.ParseCmdletParameter In cmdlet.parameters

                                ' A typed parameter gets a heading such as -Path<String>.
                                ' BufferWriteHeader2 encodes it, so the angle brackets show as
                                ' text.
                                If Not param.parametertype = "" Then
                                    BufferWriteHeader2("-" & param.Name & "<" & param.parametertype & ">")
                                Else
                                    BufferWriteHeader2("-" & param.Name)
                                End If
                                BufferWriteParagraph(param.Description)

                                BufferWriteTableStart("Parameter", "Value(s)")

                                ' When possibleValues is present, the dictionary overload writes
                                ' one row per key in sorted order, before the fixed rows.
                                If Not (param.possibleValues Is Nothing) Then
                                    BufferWriteTableRow(param.possibleValues)
                                End If

                                BufferWriteTableRow("Position", param.Position)
                                BufferWriteTableRow("Accept Pipeline Input", param.acceptPipeline)
                                BufferWriteTableRow("Default Value", param.defaultvalue)
                                BufferWriteTableRow("Required", param.required)
                                BufferWriteTableRow("Wildcards", param.globbing)

                                BufferWriteTableEnd()

                            Next


                        End If

                        ' Related links. istr is the link's position in cmdlet.links. For an
                        ' online version: entry, it selects both the navigationLink and the piece
                        ' of the space-split URI that Get-Help is asked for. Other links
                        ' containing http are trimmed to a page address, and the rest point at a
                        ' local page of the same name.
                        If cmdlet.links.Count > 0 Then
                            BufferWriteHeader("Related Links")
                            Dim istr As Integer = 0
                            For Each link As String In cmdlet.links
                                If link.ToLower = "online version:" Then
                                    Dim cmd = "@((get-help '" & EscapeSingleQuoted(cmdlet.name) & "').relatedLinks.navigationLink[" & istr.ToString & "].uri.Split(' '))[" & istr.ToString & "]"
                                    Dim uri As String = ""
                                    If runspace Is Nothing Then
                                        uri = GlobalVars._mainapp.ExecuteSilentReturnString(cmd)
                                    Else
                                        uri = ExecuteReturnString(runspace, cmd)
                                    End If
                                    BufferWriteLink(link & " " & uri, uri, -1)
                                Else
                                    ' check if it's a http link
                                    If link.Contains("http") Then
                                        ' The text is cut from the last occurrence of http, and
                                        ' anything after a known page extension is dropped. A link
                                        ' ending in page.aspx plus trailing words becomes the part
                                        ' up to and including .aspx.
                                        Dim linkShort As String = link.Substring(link.LastIndexOf("http"))
                                        If linkShort.Contains(".shtml") Then
                                            ' The order of checks matters because a shorter
                                            ' extension is contained in a longer one. Checking
                                            ' .htm before .html would cut index.html to index.htm.
                                            ' In the same way, .aspx must come before .asp.
                                            linkShort = linkShort.Substring(0, linkShort.LastIndexOf(".shtml") + 6)
                                        ElseIf linkShort.Contains(".aspx") Then
                                            linkShort = linkShort.Substring(0, linkShort.LastIndexOf(".aspx") + 5)
                                        ElseIf linkShort.Contains(".html") Then
                                            linkShort = linkShort.Substring(0, linkShort.LastIndexOf(".html") + 5)
                                        ElseIf linkShort.Contains(".htm") Then
                                            linkShort = linkShort.Substring(0, linkShort.LastIndexOf(".htm") + 4)
                                        ElseIf linkShort.Contains(".asp") Then
                                            linkShort = linkShort.Substring(0, linkShort.LastIndexOf(".asp") + 4)
                                        End If
                                        BufferWriteLink(link, linkShort)
                                    Else
                                        ' A link without http is treated as a command name. It
                                        ' points to a page beside this one, matching how helpfile
                                        ' is named after the command.
                                        BufferWriteLink(link, ".\" & link & ".htm")
                                    End If
                                End If
                                ' Adds one to istr. This runs for every link, so it stays aligned
                                ' with the link's position.
                                istr += +1
                            Next

                        End If

                        If Not cmdlet.Snapin Is Nothing Then

                            BufferWriteHeader("Snap-In Details")
                            BufferWriteParagraph(cmdlet.Snapin.Description)

                            BufferWriteTableStart("Property", "Value")

                            BufferWriteTableRow("Vendor", cmdlet.Snapin.Vendor)
                            ' Version is converted to text before the string overload receives it.
                            ' The same applies to the module version below.
                            BufferWriteTableRow("Version", cmdlet.Snapin.Version.ToString)
                            BufferWriteTableRow("Application Base", cmdlet.Snapin.ApplicationBase)
                            BufferWriteTableRow("Assembly", cmdlet.Snapin.AssemblyName)
                            BufferWriteTableRow("Module", cmdlet.Snapin.ModuleName)

                            BufferWriteTableEnd()
                        End If

                        If Not cmdlet.ModuleInfo Is Nothing Then

                            BufferWriteHeader("Module Details")
                            BufferWriteParagraph(cmdlet.ModuleInfo.Description)

                            BufferWriteTableStart("Property", "Value")

                            BufferWriteTableRow("Version", cmdlet.ModuleInfo.Version.ToString)
                            BufferWriteTableRow("Path", cmdlet.ModuleInfo.Path)
                            BufferWriteTableRow("Module", cmdlet.ModuleInfo.Name)

                            BufferWriteTableEnd()
                        End If


                    End If


                    WriteFooter()

                    ' These replacements work on breaks and headings separated by a line feed:
                    ' three breaks become one, a double break before a closing paragraph becomes
                    ' one, and breaks next to an h2 heading are removed. StringBuilder.Replace
                    ' changes the buffer and returns the same instance.
                    _strBuffer = _strBuffer.Replace("<br />" & Chr(10) & "<br />" & Chr(10) & "<br />", "<br />")
                    _strBuffer = _strBuffer.Replace("<br /><br />" & Chr(10) & "</p>", "<br />" & Chr(10) & "</p>")
                    _strBuffer = _strBuffer.Replace("<br />" & Chr(10) & "<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">", "<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">")
                    _strBuffer = _strBuffer.Replace("</h2>" & Chr(10) & "<br />", "</h2>")
                    _strBuffer = _strBuffer.Replace("</div>" & Chr(10) & "<br />" & Chr(10) & "<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">", "</div>" & Chr(10) & "<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">")

                    htmlFileWriter.Write(_strBuffer)
                    _strBuffer.Length = 0

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try

                htmlFileWriter.Close()

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            ' The buffer is cleared and busy is reset even when writing failed, so a later call
            ' can start a new page.
            _strBuffer.Length = 0
            busy = False

        End SyncLock

        Return helpfile

    End Function


    ''' <summary>
    ''' Appends text as it is, with no encoding and no newline. Callers must encode any text that
    ''' may contain markup characters before passing it.
    ''' </summary>
    Private Shared Sub BufferWriteLineNoEncode(ByVal text As String)
        Try
            _strBuffer.Append(text)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Appends text after HTML-encoding it, with no tags or newline added.
    ''' </summary>
    Private Shared Sub BufferWriteLine(ByVal text As String)
        Try
            _strBuffer.Append(HttpUtility.HtmlEncode(text))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one two-cell table row. Spaces in the first cell become &amp;#160; so a name stays on
    ''' one line, while the encoded second cell can wrap. The row belongs between
    ''' BufferWriteTableStart and BufferWriteTableEnd.
    ''' </summary>
    Private Shared Sub BufferWriteTableRow(ByVal text As String, ByVal desc As String)
        Try
            _strBuffer.Append("<tr>")
            ' Spaces in the first cell become &#160; so names do not wrap. The second cell is
            ' encoded but may wrap.
            _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_0_RowSep_ColSep" & Chr(34) & "><p>" & HttpUtility.HtmlEncode(text).Replace(" ", "&#160;") & "</p></td>")
            _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_1_RowSep_ColEnd" & Chr(34) & "><p>" & HttpUtility.HtmlEncode(desc) & "</td>")
            _strBuffer.Append("</tr>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The second cell lists every item, encoded and followed by a break. When desc is Nothing, the
    ''' row has only the first cell.
    ''' </summary>
    Private Shared Sub BufferWriteTableRow(ByVal text As String, ByVal desc As Collection(Of String))
        Try
            _strBuffer.Append("<tr>")
            _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_0_RowSep_ColSep" & Chr(34) & "><p>" & HttpUtility.HtmlEncode(text).Replace(" ", "&#160;") & "</p></td>")
            If Not desc Is Nothing Then
                _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_1_RowSep_ColEnd" & Chr(34) & "><p>")
                For Each d As String In desc
                    _strBuffer.Append(HttpUtility.HtmlEncode(d) & "<br />")
                Next
                _strBuffer.Append("</p></td>")
            End If
            _strBuffer.Append("</tr>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per key, in the dictionary's sorted key order. Each key's values are listed
    ''' with breaks in the second cell. Unlike the other overloads, spaces in the key are not
    ''' replaced.
    ''' </summary>
    Private Shared Sub BufferWriteTableRow(ByVal desc As SortedDictionary(Of String, Collection(Of String)))
        Try
            For Each d As String In desc.Keys
                _strBuffer.Append("<tr>")
                _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_0_RowSep_ColSep" & Chr(34) & "><p>" & HttpUtility.HtmlEncode(d) & "</p></td>")
                _strBuffer.Append("<td class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Body_0_1_RowSep_ColEnd" & Chr(34) & "><p>")
                For Each i As String In desc(d)
                    _strBuffer.Append(HttpUtility.HtmlEncode(i) & "<br />")
                Next
                _strBuffer.Append("</p></td>")
                _strBuffer.Append("</tr>")
            Next

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Writes an encoded h2 section heading. The page methods use it to start each section.
    ''' </summary>
    Private Shared Sub BufferWriteHeader(ByVal text As String)
        Try
            _strBuffer.Append("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">" & HttpUtility.HtmlEncode(text) & "</h2>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an encoded h3 subheading, used for example numbers and parameter names.
    ''' </summary>
    Private Shared Sub BufferWriteHeader2(ByVal text As String)
        Try
            _strBuffer.Append("<h3 class=" & Chr(34) & "Heading3" & Chr(34) & ">" & HttpUtility.HtmlEncode(text) & "</h3>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' The collection overload writes an h2 heading, not an h3, and puts a break after every item.
    ''' A Nothing collection leaves an empty heading.
    ''' </summary>
    Private Shared Sub BufferWriteHeader2(ByVal text As Collection(Of String))

        Try
            _strBuffer.Append("<h2 class=" & Chr(34) & "Heading2" & Chr(34) & ">")
            If Not text Is Nothing Then
                For Each d As String In text
                    _strBuffer.Append(HttpUtility.HtmlEncode(d) & "<br />")
                Next
            End If
            _strBuffer.Append("</h2>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every item, encoded and followed by a break, in one Body paragraph. A Nothing
    ''' collection gives an empty paragraph.
    ''' </summary>
    Private Shared Sub BufferWriteParagraph(ByVal text As Collection(Of String))
        Try
            _strBuffer.Append("<p class=" & Chr(34) & "Body" & Chr(34) & ">")
            If Not text Is Nothing Then
                For Each d As String In text
                    _strBuffer.Append(HttpUtility.HtmlEncode(d) & "<br />")
                Next
            End If
            _strBuffer.Append("</p>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Shared Sub BufferWriteParagraph(ByVal text As String)
        Try
            _strBuffer.Append("<p class=" & Chr(34) & "Body" & Chr(34) & ">" & HttpUtility.HtmlEncode(text) & "</p>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one encoded code line followed by a break. Callers wrap a run of these in a codebox
    ''' element.
    ''' </summary>
    Private Shared Sub BufferWriteCodeParagraph(ByVal text As String)

        Try
            _strBuffer.Append(HttpUtility.HtmlEncode(text) & "<br />")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The link text and URL are inserted without encoding. With c = -1 the link is plain. Any
    ''' other c adds a number, so c = 3 gives "3. " in front of the link.
    ''' </summary>
    Private Shared Sub BufferWriteLink(ByVal text As String, ByVal url As String, Optional ByVal c As Integer = -1)
        Try
            If c = -1 Then
                _strBuffer.Append("<p class=" & Chr(34) & "Body" & Chr(34) & "><a href=" & Chr(34) & url & Chr(34) & ">" & text & "</a></p>")
            Else
                _strBuffer.Append("<p class=" & Chr(34) & "Body" & Chr(34) & ">" & c & ". <a href=" & Chr(34) & url & Chr(34) & ">" & text & "</a></p>")
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a two-column table inside a Body paragraph, with fixed widths of 165 and 350 pixels
    ''' and the column names inserted raw. It must be followed by rows and then BufferWriteTableEnd,
    ''' which closes the tbody, table and paragraph opened here.
    ''' </summary>
    Private Shared Sub BufferWriteTableStart(ByVal col1 As String, ByVal col2 As String)

        Try

            BufferWriteLineNoEncode("<p class=" & Chr(34) & "Body" & Chr(34) & ">")
            BufferWriteLineNoEncode("<table class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet" & Chr(34) & "; margin-left: 0; margin-right: auto; cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            BufferWriteLineNoEncode("<col style=" & Chr(34) & "width: 165px;" & Chr(34) & " /><col style=" & Chr(34) & "width: 350px;" & Chr(34) & " />")
            BufferWriteLineNoEncode("<thead>")
            BufferWriteLineNoEncode("<tr>")
            BufferWriteLineNoEncode("<th class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Head_0_0_RowSep_ColSep" & Chr(34) & ">" & col1 & "</th>")
            BufferWriteLineNoEncode("<th class=" & Chr(34) & "TableStyle_Melretro_Table_Stylesheet_Head_0_1_RowSep_ColEnd" & Chr(34) & ">" & col2 & "</th>")
            BufferWriteLineNoEncode("</tr>")
            BufferWriteLineNoEncode("</thead>")
            BufferWriteLineNoEncode("<tbody>")

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    Private Shared Sub BufferWriteTableEnd()
        Try
            ' Closes the tbody, table and paragraph in the order BufferWriteTableStart opened
            ' them.
            BufferWriteLineNoEncode("</tbody></table></p>")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

End Class
