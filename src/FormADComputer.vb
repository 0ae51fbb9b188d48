' Lets the user build a list of target computers, either typed in as names or IP addresses or
' picked from an Active Directory search shown as a tree of containers. GetAllComputers binds to
' the default naming context from rootDSE or to a typed server, optionally narrowed to an OU path,
' and runs a paged LDAP search for computer objects. It feeds each result's DN to addnode, which
' builds the tree. Checking a tree leaf adds a list item through addComputerItem, the AfterCheck
' handler removes it on uncheck, and deleting list items unchecks matching leaves. ldaproot ties
' tree and list together, because list keys are the lowercased host name plus the dotted domain
' derived from it, and SelectComputerString reads and writes the whole list as one comma-separated
' string.
Imports System.ComponentModel
Imports DevComponents.Editors
Imports System.Net
Imports System.Drawing
Imports System.DirectoryServices
Imports DevComponents.DotNetBar
Public Class FormADComputer

    ''' <summary>
    ''' Scratch buffer for SelectComputerString: the getter clears and rebuilds it from the list on
    ''' every read, so it does not keep what the setter stored.
    ''' </summary>
    Dim m_SelectComputerString As String = ""
    ''' <summary>
    ''' RootDSE searches the default naming context of the domain this machine belongs to; FQDN
    ''' binds to the server or domain typed in TextBoxXFQD, with optional credentials.
    ''' </summary>
    Private Enum SearchType
        RootDSE
        FQDN
    End Enum
    ''' <summary>
    ''' Stop flag: cleared at the start of each search, set by the Stop button, and polled once per
    ''' search result.
    ''' </summary>
    Dim m_stopAD As Boolean = False

    Public Function IsIpAddressValid(ByVal Address As String) As Boolean
        Dim ValidAddress As IPAddress = Nothing
        Return IPAddress.TryParse(Address, ValidAddress)
    End Function
    ''' <summary>
    ''' Checks only a single label, the host part before the first dot: letters, digits and inner
    ''' hyphens pass, so "PC-01" is valid but "PC_01" and "-PC" are rejected.
    ''' </summary>
    Public Function IsComputerNameValid(ByVal computername As String) As Boolean
        'http://technet.microsoft.com/en-us/library/cc959336.aspx
        'http://technet.microsoft.com/en-us/library/cc959349.aspx
        If computername.StartsWith("-") Then Return False
        If computername.EndsWith("-") Then Return False
        Dim achar As Char
        For Each achar In computername.ToCharArray
            ' Char.IsLetterOrDigit follows Unicode categories, so letters outside ASCII also pass
            ' this test.
            If Char.IsLetterOrDigit(achar) = False And achar <> "-" Then
                Return False
            End If
        Next
        Return True
    End Function
    Public Property SelectComputerString() As String
        Get
            m_SelectComputerString = ""
            For Each lvi As ListViewItem In ListViewExComputer.Items
                ' Items added from an IP address or a bare name have an empty domain column, so
                ' only the host text is emitted for them.
                If lvi.SubItems(1).Text.Trim.Length > 0 Then
                    m_SelectComputerString = (m_SelectComputerString + " " + (lvi.Text.Trim + "." + lvi.SubItems(1).Text.Trim))

                Else
                    m_SelectComputerString = m_SelectComputerString + " " + lvi.Text.Trim
                End If

            Next
            ' Items are first joined with single spaces, and then every space becomes ", ", which
            ' produces the comma-separated form the setter splits again.
            Return m_SelectComputerString.Trim.Replace(" ", ", ")
        End Get
        Set(ByVal Value As String)
            ' The setter replaces the whole list: it clears it, splits on commas, drops empty
            ' pieces, and trims each piece before handing it to addComputerItem.
            m_SelectComputerString = Value
            ListViewExComputer.Items.Clear()
            Dim tmp As String
            Dim vtmp() As String
            Dim gs() As String = {","}
            If m_SelectComputerString.Trim.Length > 0 Then
                vtmp = m_SelectComputerString.Split(gs, StringSplitOptions.RemoveEmptyEntries)
                ListViewExComputer.BeginUpdate()
                For Each tmp In vtmp
                    tmp = tmp.Trim
                    addComputerItem(tmp)
                Next
                ListViewExComputer.EndUpdate()
                ListViewExComputer.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pushes the tree's check state into the list, recursing through every container below anode.
    ''' A checked leaf with no list item is added, while an existing item is rechecked or unchecked
    ''' to match its leaf. Unlike the AfterCheck handler, this method never removes list items.
    ''' </summary>
    Public Sub GetSelectComputer(ByVal anode As TreeNode)
        Dim atmpNode As TreeNode
        Dim aarr() As ListViewItem
        If Not anode Is Nothing Then
            ListViewExComputer.BeginUpdate()
            For Each atmpNode In anode.Nodes
                ' Only computer leaves carry a "CN=" key; container nodes are keyed "OU=..." (or
                ' "CN=COMPUTERS"), and the domain root node is keyed by the dotted domain name.
                If atmpNode.Name.StartsWith("CN=") Then
                    ' The lookup key matches how addComputerItem keys items, the lowercased full
                    ' name. Leaf "PC1" under ldaproot "DC=corp,DC=local" is looked up as
                    ' "pc1.corp.local".
                    aarr = ListViewExComputer.Items.Find(atmpNode.Text.Trim + "." + ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".").ToLower, False)
                    If atmpNode.Checked Then
                        If aarr.Length = 0 Then
                            'Need to add computer to the ListBox
                            addComputerItem(atmpNode.Text.Trim + "." + ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", "."))
                        Else
                            aarr(0).Checked = True
                        End If
                    Else
                        If aarr.Length <> 0 Then
                            aarr(0).Checked = False

                        End If
                    End If
                End If
                If atmpNode.Nodes.Count > 0 Then
                    GetSelectComputer(atmpNode)
                End If
            Next
            ListViewExComputer.EndUpdate()
            ListViewExComputer.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Counts checked computer leaves anywhere below anode, excluding anode itself; checked
    ''' containers are not counted.
    ''' </summary>
    Public Function GetSelectedComputerCount(ByVal anode As TreeNode) As Integer
        Dim tmpCount As Integer = 0
        If Not anode Is Nothing Then
            For Each atmpNode As TreeNode In anode.Nodes
                If atmpNode.Checked AndAlso atmpNode.Name.StartsWith("CN=") Then
                    tmpCount += 1
                End If
                If atmpNode.Nodes.Count > 0 Then

                    tmpCount += GetSelectedComputerCount(atmpNode)
                End If
            Next
        End If
        Return tmpCount
    End Function

    ''' <summary>
    ''' The search runs on the UI thread, so the spinner and Stop button are switched on before it
    ''' and off after. A Stop click is only seen through the DoEvents call inside the result loop.
    ''' </summary>
    Private Sub ButtonSearchAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearchAD.Click
        ButtonStopSearch.Enabled = True
        LoadingCircleSearch.Visible = True
        LoadingCircleSearch.Active = True

        GetAllComputers()
        LoadingCircleSearch.Visible = False
        LoadingCircleSearch.Active = False
        ButtonStopSearch.Enabled = False

    End Sub

    ''' <summary>
    ''' Builds one tree path from a DN relative to the domain, working from the right-most
    ''' (outermost) component inward. "CN=PC1,OU=Sales,OU=East" finds or adds node "OU=East", then
    ''' "OU=Sales" under it, then the leaf "PC1". Each level is looked up by its full RDN key, so
    ''' repeated containers are shared between results.
    ''' </summary>
    Sub addnode(ByVal nodedef As String, ByVal parentnode As TreeNode)
        Try
            Dim gs() As String = {","}
            Dim tmpNew() As String = nodedef.Split(gs, StringSplitOptions.RemoveEmptyEntries)
            If tmpNew.Length > 1 Then
                Dim r() = parentnode.Nodes.Find(tmpNew(tmpNew.Length - 1).Trim, False)
                If r.Length > 0 Then
                    ' Dropping everything from the last comma onward strips the component just
                    ' handled; "CN=PC1,OU=Sales,OU=East" recurses with "CN=PC1,OU=Sales".
                    addnode(nodedef.Substring(0, nodedef.LastIndexOf(",")), CType(r(0), TreeNode))
                Else
                    ' Containers get image index 0 and display text without the "CN="/"OU="
                    ' prefix.
                    addnode(nodedef.Substring(0, nodedef.LastIndexOf(",")), CType(parentnode.Nodes.Add(tmpNew(tmpNew.Length - 1).Trim, tmpNew(tmpNew.Length - 1).Trim.Replace("CN=", "").Replace("OU=", ""), 0), TreeNode))
                End If
            Else
                ' The single remaining component is the computer itself, added as a leaf with
                ' image 1 and keyed by its full RDN, such as "CN=PC1".
                Dim aNode As TreeNode = parentnode.Nodes.Add(nodedef.Trim, nodedef.Trim.Replace("CN=", "").Replace("OU=", ""), 1, 1)

                Dim aarr() As ListViewItem = ListViewExComputer.Items.Find((aNode.Text.Trim + "." + ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".")).ToLower, False)
                If aarr.Length <> 0 Then
                    ' A computer already in the list appears with its current check state, so a
                    ' new search keeps earlier selections visible in the tree.
                    aNode.Checked = aarr(0).Checked
                End If
            End If
        Catch ex As Exception
            ' Failures are only logged, so a DN that cannot be placed is skipped while the search
            ' loop carries on with the remaining results.
            CLog.WriteLog("Error: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the search root, builds the LDAP filter, then streams results into the tree while
    ''' updating the count label. The setup errors inside the inner Try, plus the two GoTo jumps,
    ''' all land at Done with ErrorOccurred set, which skips the search. COM errors raised by the
    ''' search itself reach the outer Catch blocks.
    ''' </summary>
    Public Sub GetAllComputers()

        Dim ErrorOccurred As Boolean = False

        Dim ldap As DirectoryEntry = Nothing
        Dim currntDomain As DirectoryEntry = Nothing
        Dim tmp As String = ""

        Try
            Try
                If _searchType = SearchType.FQDN Then
                    If TextBoxXFQD.Text.Trim.Length > 0 Then
                        ' Both the existence check and the later binds use the text as typed, not
                        ' trimmed.
                        If DirectoryEntry.Exists("LDAP://" + TextBoxXFQD.Text) = False Then
                            MessageBoxEx.Show(TextBoxXFQD.Text + " path not found", "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ErrorOccurred = True
                            GoTo Done
                        End If
                        If TextBoxXOU.Text.Trim.Length > 0 Then
                            tmp = ""
                            ' The OU box holds a backslash path written from the outermost
                            ' container inward. "East\Sales" becomes tokens East and Sales, and
                            ' because each new token is prefixed, the result is
                            ' "OU=Sales,OU=East,", the inner-first order a DN needs.
                            Dim tarray() As Byte = System.Text.Encoding.ASCII.GetBytes(TextBoxXOU.Text)
                            Dim tmstream As New System.IO.MemoryStream(tarray)
                            Dim parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(tmstream)
                            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                            parser.SetDelimiters("\")
                            Dim currentRow As String()
                            currentRow = parser.ReadFields()
                            For Each tok As String In currentRow
                                ' A leading "Computers" token maps to "CN=COMPUTERS,", because
                                ' that default container is a CN and not an OU. The same word
                                ' later in the path is treated as an OU.
                                If tok.ToUpper.Trim = "COMPUTERS" And tmp = "" Then
                                    tmp = "CN=COMPUTERS,"
                                Else
                                    tmp = "OU=" + tok.Trim + "," + tmp
                                End If
                            Next

                        Else
                            tmp = ""
                        End If


                        ldap = New System.DirectoryServices.DirectoryEntry("LDAP://" + TextBoxXFQD.Text)

                        ' ldaproot takes the DN of whatever object the typed name binds to; it
                        ' later gives the tree root name and the suffix cut from every result DN.
                        ldaproot = ldap.Properties("distinguishedName").Value.ToString
                        ' The search goes to the server typed in; a path of the DN alone is bound only
                        ' where Windows locates a domain controller for it.
                        currntDomain = New DirectoryEntry("LDAP://" + TextBoxXFQD.Text + "/" + tmp + ldap.Properties("distinguishedName").Value.ToString)
                        ' Credentials are set only when a user name is given; otherwise the bind
                        ' uses the current Windows account.
                        If TextBoxXUsername.Text.Trim.Length > 0 Then
                            currntDomain.Username = TextBoxXUsername.Text
                            currntDomain.Password = TextBoxXPassword.Text
                        End If


                    Else
                        MessageBoxEx.Show("Please provide a domain", "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ErrorOccurred = True
                        GoTo Done

                    End If
                Else
                    ' A failed check here sets ErrorOccurred without a GoTo, and flow still falls
                    ' through to Done because the Else branch is skipped.
                    If DirectoryEntry.Exists("LDAP://rootDSE") = False Then
                        MessageBoxEx.Show("Unable to access RootDSE", "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ErrorOccurred = True
                    Else
                        If TextBoxXOU.Text.Trim.Length > 0 Then
                            tmp = ""
                            Dim tarray() As Byte = System.Text.Encoding.ASCII.GetBytes(TextBoxXOU.Text)
                            Dim tmstream As New System.IO.MemoryStream(tarray)
                            Dim parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(tmstream)
                            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                            parser.SetDelimiters("\")
                            Dim currentRow As String()
                            currentRow = parser.ReadFields()
                            For Each tok As String In currentRow
                                ' In this branch, empty tokens such as those from "East\\Sales" or
                                ' a trailing backslash are skipped.
                                If tok.Trim.Length > 0 Then
                                    If tok.ToUpper.Trim = "COMPUTERS" And tmp = "" Then
                                        tmp = "CN=COMPUTERS,"
                                    Else
                                        tmp = "OU=" + tok.Trim + "," + tmp
                                    End If
                                End If
                            Next

                        Else
                            tmp = ""
                        End If

                        ldap = New System.DirectoryServices.DirectoryEntry("LDAP://rootDSE")

                        currntDomain = New DirectoryEntry("LDAP://" + tmp + ldap.Properties("defaultNamingContext").Value.ToString)
                        ldaproot = ldap.Properties("defaultNamingContext").Value.ToString
                    End If
                End If

            Catch ex As Exception
                ' Any setup failure clears the old tree so stale results are not shown, then falls
                ' through to Done with ErrorOccurred set.
                TreeViewComputer.Nodes.Clear()
                MessageBoxEx.Show(ex.Message, "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Error)
                CLog.WriteLog("AD: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                ErrorOccurred = True
            End Try
Done:
            ' The count label is reset even when setup failed, so an aborted search never shows
            ' the previous search's count.
            LabelCount.Text = "0 computers found"
            If ErrorOccurred = False Then
                Dim filter As String = ""
                If TextBoxXFilters.Text.Trim.Length > 0 Then
                    Dim ax As String = ""
                    Dim gs() As String = {","}
                    ' Each comma-separated name adds one cn term inside the AND. "PC*" yields
                    ' "(&(objectCategory=Computer)(cn=PC*))", and LDAP treats the asterisk as a
                    ' wildcard.
                    Dim tmpFilt() As String = TextBoxXFilters.Text.Trim.Split(gs, StringSplitOptions.RemoveEmptyEntries)
                    For Each afilt As String In tmpFilt
                        ax = ax + "(cn=" + afilt + ")"
                    Next
                    filter = "(&(objectCategory=Computer)" + ax + ")"
                Else
                    filter = "(objectCategory=Computer)"
                End If

                ' currntDomain is the search base, so with an OU path only that container and its
                ' subtree are searched.
                Dim search As New DirectorySearcher(currntDomain, filter)
                search.SearchScope = DirectoryServices.SearchScope.Subtree
                ' A PageSize above zero makes the search paged, so domains with more computers
                ' than the server's per-query limit are still listed in full; SizeLimit 0 leaves
                ' the total to the server default.
                search.SizeLimit = 0
                search.PageSize = 2000

                TreeViewComputer.Nodes.Clear()
                ' The root node's key and text are both the dotted domain name, for example
                ' "DC=corp,DC=local" becomes "corp.local". Later lookups find it by that key.
                TreeViewComputer.Nodes.Add(ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", "."), ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", "."))
                ' count is a form field, so the final label and the "none found" message below
                ' read the same value the loop updates.
                count = 0
                TreeViewComputer.SuspendLayout()

                ' The tree is disabled during the fill so the user cannot check nodes while they
                ' are still being added.
                TreeViewComputer.Enabled = False

                m_stopAD = False
                For Each result As SearchResult In search.FindAll
                    Try
                        ' The flag is tested before processing, so after Stop the current result
                        ' is dropped and nothing more is added.
                        If m_stopAD = True Then
                            Exit For
                        End If
                        ' The DN below the domain as Active Directory writes it ("CN=PC1,OU=Sales"): a path
                        ' with a server names it first ("LDAP://server/CN=PC1,..."), and an LDAP server may
                        ' write the prefix and the attribute names in lower case ("ldap://", "cn=").
                        Dim dn As String = result.GetDirectoryEntry.Path.ToString.Substring("LDAP://".Length)
                        ' The slash must come before the first "=" to count as a server separator,
                        ' so a slash inside an RDN value is left alone.
                        If dn.IndexOf("/") >= 0 AndAlso dn.IndexOf("/") < dn.IndexOf("=") Then dn = dn.Substring(dn.IndexOf("/") + 1)
                        ' Cuts the domain suffix plus its joining comma. For dn
                        ' "CN=PC1,OU=Sales,DC=corp,DC=local" (32 characters) and ldaproot
                        ' "DC=corp,DC=local" (16), it keeps 32 − 16 − 1 = 15 characters,
                        ' "CN=PC1,OU=Sales". The regex uppercases attribute names so keys match
                        ' the "CN=" tests elsewhere.
                        Dim ou As String = System.Text.RegularExpressions.Regex.Replace(dn.Substring(0, dn.Length - ldaproot.Length - 1), "(^|,)\w+=", Function(m) m.Value.ToUpper)
                        ' Pumps pending UI messages so the Stop button click and label updates are
                        ' handled while FindAll keeps enumerating.
                        Application.DoEvents()
                        count += 1
                        If count = 1 Then
                            LabelCount.Text = count.ToString + " computer found"
                        Else
                            LabelCount.Text = count.ToString + " computers found"
                        End If
                        addnode(ou, TreeViewComputer.Nodes(ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".")))
                    Catch ex As Exception
                        ' A failing result is reported and logged, and the loop continues with the
                        ' next one.
                        MessageBoxEx.Show("Error connecting to: " + result.GetDirectoryEntry.Name.ToString + ControlChars.NewLine + ex.Message.ToString, "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        CLog.WriteLog("AD: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                        ErrorOccurred = True
                    End Try
                Next
                TreeViewComputer.ResumeLayout()
                ' Sort orders nodes alphabetically by text at every level once all results are in.
                TreeViewComputer.Sort()
                TreeViewComputer.Enabled = True
                If count = 1 Then
                    LabelCount.Text = count.ToString + " computer found"
                Else
                    LabelCount.Text = count.ToString + " computers found"
                End If
                ' Only the domain root is expanded, leaving containers collapsed.
                TreeViewComputer.Nodes(ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".")).Expand()
            End If
        Catch comEx As DirectoryServicesCOMException
            TreeViewComputer.Nodes.Clear()
            MessageBoxEx.Show(comEx.Message + vbCr + comEx.ExtendedErrorMessage, "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("AD: " & comEx.Message & ControlChars.NewLine & comEx.Source & ControlChars.NewLine & comEx.StackTrace)
            ErrorOccurred = True
        Catch ex As Exception
            TreeViewComputer.Nodes.Clear()
            MessageBoxEx.Show(ex.Message, "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("AD: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
            ErrorOccurred = True
        End Try
        ' The "none found" notice appears only after a clean search, not after an error or an
        ' empty setup.
        If count = 0 And ErrorOccurred = False Then
            MessageBoxEx.Show("No computers were found matching the search criteria.", "Search Active Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub
    ''' <summary>
    ''' Number of results processed in the latest search, including any whose addnode call failed
    ''' and was only logged.
    ''' </summary>
    Dim count As Integer = 0
    ''' <summary>
    ''' DN of the domain root (for example "DC=corp,DC=local"). It is set by each search, and until
    ''' the first search it is empty, so every domain suffix and root-node lookup depends on a
    ''' search having run.
    ''' </summary>
    Dim ldaproot As String = ""
    Dim lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Setting Checked on each child raises AfterCheck again for that child, so checking a
    ''' container cascades down to every leaf. Only computer leaves touch the list.
    ''' </summary>
    Private Sub TreeViewComputer_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewComputer.AfterCheck
        ListViewExComputer.BeginUpdate()
        If e.Node.Nodes.Count > 0 Then
            For Each atmpNode As TreeNode In e.Node.Nodes
                atmpNode.Checked = e.Node.Checked
            Next
        ElseIf e.Node.Name.StartsWith("CN=") Then
            ' Same lowercased full-name key that addComputerItem assigns, so the item added for
            ' this leaf is the one found.
            Dim aarr() As ListViewItem = ListViewExComputer.Items.Find((e.Node.Text.Trim + "." + ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".")).ToLower, False)
            If e.Node.Checked Then
                If aarr.Length = 0 Then
                    'Need to add computer to the ListBox

                    addComputerItem(e.Node.Text.Trim + "." + ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", "."))
                End If
            Else
                If aarr.Length <> 0 Then
                    'remove computer from the ListBox
                    aarr(0).Remove()

                End If
            End If
        End If

        ListViewExComputer.EndUpdate()
        ListViewExComputer.Refresh()
    End Sub

    Private Sub FormADComputer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the application's help window at the topic for managing computers.
        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/Remoting Configurations/ManageComputers.htm")
        End If
    End Sub


    Private Sub FormADComputer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LabelCount.Text = ""

        ' Column 0 holds the host name (item Text) and column 1 the domain (SubItems(1));
        ' SelectComputerString and DeleteFocussedItem read them by those positions.
        With ListViewExComputer
            .Columns.Add("Computer", 170)
            .Columns.Add("Domain", 250)

        End With

        lvwColumnSorter = New ListViewColumnSorter()
        Me.ListViewExComputer.ListViewItemSorter = lvwColumnSorter
        TabControl1.SelectedIndex = 0

        ' Starting on index 0 puts the form in RootDSE mode; the selection handler sets
        ' _searchType and disables the server and credential fields.
        ComboBoxExSearchType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction; clicking another column starts that
    ''' column ascending.
    ''' </summary>
    Private Sub ListViewExComputer_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewExComputer.ColumnClick
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListViewExComputer.Sort()
    End Sub

    ''' <summary>
    ''' Counts rootNode itself plus every descendant that is checked, containers included, unlike
    ''' GetSelectedComputerCount, which skips containers and the starting node.
    ''' </summary>
    Function CountCheckedNodes(ByVal rootNode As TreeNode) As Integer
        Dim checkedNodeCount As Integer = 0
        If rootNode.Checked Then
            checkedNodeCount = 1
        End If
        For Each aNode As TreeNode In rootNode.Nodes
            checkedNodeCount += CountCheckedNodes(aNode)
        Next
        Return checkedNodeCount
    End Function

    ''' <summary>
    ''' Adds one checked item with image 1, keyed by the lowercased full input so later Find calls
    ''' with a lowercased name locate it. Duplicates are not checked here; callers test the key
    ''' first where they need to.
    ''' </summary>
    Sub addComputerItem(ByVal strComputer As String)
        Try
            If strComputer.LastIndexOf(",") <> 0 Then
                strComputer = strComputer.Substring(0, strComputer.Length)
            End If

            If IsIpAddressValid(strComputer) Then
                With ListViewExComputer
                    Dim lvi1 As ListViewItem = .Items.Add(strComputer.ToLower, strComputer.Trim, 1)
                    lvi1.Checked = True
                    Dim lvsi1 As ListViewItem.ListViewSubItem = lvi1.SubItems.Add("")
                    lvi1.ToolTipText = strComputer
                    lvi1.EnsureVisible()

                End With

            Else
                ' Splits at the first dot only: "PC1.corp.local" gives host "PC1" and domain
                ' "corp.local", keyed "pc1.corp.local". Only the host part is validated.
                Dim tarray() As String = strComputer.Split(".", 2, StringSplitOptions.RemoveEmptyEntries)
                If Not IsComputerNameValid(tarray(0).ToString) Then
                    ' An invalid host part shows this message and nothing is added to the list.
                    MessageBoxEx.Show("Computer name or IP address validation failed for """ + strComputer + """. Avoid using the underscore (_) character in machine names. Internet standards dictate that domain names conform to the host name requirements described in Internet Official Protocol Standards RFC 952 and RFC 1123. Domain names must contain only letters (upper or lower case) and digits. In addition, IP addresses should conform to standard IPv4 and IPv6 naming conventions.", "Add Computer Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                If tarray.Length = 1 Then
                    With ListViewExComputer
                        Dim lvi1 As ListViewItem = .Items.Add(strComputer.ToLower, strComputer.Trim, 1)
                        lvi1.Checked = True
                        Dim lvsi1 As ListViewItem.ListViewSubItem = lvi1.SubItems.Add("")
                        lvi1.ToolTipText = strComputer
                        lvi1.EnsureVisible()

                    End With
                Else
                    With ListViewExComputer
                        Dim lvi1 As ListViewItem = .Items.Add(strComputer.ToLower, tarray(0).Trim.ToString, 1)
                        lvi1.Checked = True
                        Dim lvsi1 As ListViewItem.ListViewSubItem = lvi1.SubItems.Add(tarray(1).Trim)
                        lvi1.ToolTipText = strComputer
                        lvi1.EnsureVisible()

                    End With

                End If
            End If

        Catch ex As Exception
            ' Errors are shown with the same title used by the add path, then logged.
            MessageBoxEx.Show(ex.Message, "Select Remote Computers", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("Error: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub


    Private Sub ListViewExComputer_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewExComputer.ItemChecked
    End Sub
    ''' <summary>
    ''' Looks up the domain root by the same dotted key used when the tree was built, then syncs all
    ''' checks into the list.
    ''' </summary>
    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetSelectComputer(TreeViewComputer.Nodes(ldaproot.Replace("LDAP://", "").Replace("DC=", "").Replace(",", ".")))
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteFocussedItem()
    End Sub

    ''' <summary>
    ''' For each selected item whose domain column matches the tree root's text, matching leaves are
    ''' unchecked, and that raises AfterCheck for those leaves. The item is then removed from the
    ''' list.
    ''' </summary>
    Private Sub DeleteFocussedItem()
        If ListViewExComputer.SelectedItems.Count > 0 Then
            For Each aitem As ListViewItem In ListViewExComputer.SelectedItems

                If TreeViewComputer.Nodes.Count > 0 Then
                    If aitem.SubItems(1).Text = TreeViewComputer.Nodes(0).Text Then
                        findDeleteComputer(TreeViewComputer.Nodes(0), aitem.Text)
                    End If

                End If
                ListViewExComputer.Items.Remove(aitem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Unchecks every computer leaf in the subtree whose display text equals testvalue, searching
    ''' all levels because the same host can only be matched by text, not by container.
    ''' </summary>
    Sub findDeleteComputer(ByVal anode As TreeNode, ByVal testvalue As String)
        If Not anode Is Nothing Then
            For Each atmpNode As TreeNode In anode.Nodes
                If atmpNode.Text = testvalue Then
                    If atmpNode.Name.StartsWith("CN=") Then
                        atmpNode.Checked = False
                    End If
                End If
                If atmpNode.Nodes.Count > 0 Then
                    findDeleteComputer(atmpNode, testvalue)
                End If
            Next

        End If
    End Sub

    Private Sub ButtonStopSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStopSearch.Click
        ' Only sets the flag; the search loop notices it on the next result, after DoEvents has
        ' let this click run.
        m_stopAD = True
        LoadingCircleSearch.Visible = False
        LoadingCircleSearch.Active = False
        ButtonStopSearch.Enabled = False
    End Sub

    ''' <summary>
    ''' Delete is offered only when at least one list item is selected.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If ListViewExComputer.SelectedItems.Count = 0 Then
            DeleteToolStripMenuItem.Enabled = False
        Else
            DeleteToolStripMenuItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is rootDSE mode, where the server and credential fields do not apply; any other
    ''' index switches to FQDN mode.
    ''' </summary>
    Private Sub ComboBoxExSearchType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSearchType.SelectedIndexChanged
        If ComboBoxExSearchType.SelectedIndex = 0 Then
            _searchType = SearchType.RootDSE
            TextBoxXFQD.Enabled = False
            TextBoxXUsername.Enabled = False
            TextBoxXPassword.Enabled = False
            Label1.Enabled = False
            Label2.Enabled = False
            Label3.Enabled = False
        Else
            _searchType = SearchType.FQDN
            TextBoxXFQD.Enabled = True
            TextBoxXUsername.Enabled = True
            TextBoxXPassword.Enabled = True
            Label1.Enabled = True
            Label2.Enabled = True
            Label3.Enabled = True
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Setting DialogResult before Close tells a caller using ShowDialog how the form was
        ' dismissed.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub
    Private Sub TextBoxXComputer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXComputer.KeyPress
        ' Enter arrives as character 13, which equals Keys.Enter, so pressing Enter acts as the
        ' Add button.
        If Asc(e.KeyChar) = Keys.Enter Then
            ButtonAdd_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Enter in any AD field except the OU box starts a search.
    ''' </summary>
    Private Sub TextBoxAD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXFQD.KeyPress, TextBoxXUsername.KeyPress, TextBoxXPassword.KeyPress, TextBoxXFilters.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ButtonSearchAD_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Accepts several comma-separated names at once; an entry whose lowercased text is already an
    ''' item key is skipped, and the box is cleared afterwards.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Dim gs() As String = {","}
        Dim tmp() As String
        tmp = TextBoxXComputer.Text.Split(gs, StringSplitOptions.RemoveEmptyEntries)

        If Not tmp Is Nothing Then
            ListViewExComputer.BeginUpdate()
            For Each at As String In tmp
                Dim alvi() As ListViewItem = ListViewExComputer.Items.Find(at.ToLower, False)
                If alvi.Length = 0 Then
                    addComputerItem(at.Trim)
                End If

            Next
            ListViewExComputer.EndUpdate()
            ListViewExComputer.Refresh()

        End If

        TextBoxXComputer.Text = ""
    End Sub


    ''' <summary>
    ''' Set by the search-type combo; before any selection it holds RootDSE, the enum's first value.
    ''' </summary>
    Private _searchType As SearchType
    Private Sub ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        DeleteFocussedItem()

    End Sub

    ''' <summary>
    ''' Moves the dragged item to the insertion mark by inserting a clone and then removing the
    ''' original, which keeps the target index valid.
    ''' </summary>
    Private Sub ListViewDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewExComputer.DragDrop

        Dim itemIndex As Integer = ListViewExComputer.InsertionMark.Index

        ' If the insertion mark is not visible, exit the method.
        If itemIndex = -1 Then
            Return
        End If

        ' If the insertion mark is to the right of the item with 
        ' the corresponding index, increment the target index.
        If ListViewExComputer.InsertionMark.AppearsAfterItem Then
            itemIndex += 1
        End If

        ' Retrieve the dragged item.
        Dim draggedItem As ListViewItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)

        ' Insert a copy of the dragged item at the target index.
        ' A copy must be inserted before the original item is removed
        ' to preserve item index values.
        ListViewExComputer.Items.Insert(itemIndex, DirectCast(draggedItem.Clone, ListViewItem))

        ' Remove the original copy of the dragged item.
        ListViewExComputer.Items.Remove(draggedItem)
    End Sub

    Private Sub ListViewItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListViewExComputer.ItemDrag
        ' Initiate a drag-and-drop operation with the dragged item
        ' in the allowed drop effects.
        Me.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub ListViewDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewExComputer.DragEnter
        ' Indicate that a move is allowed, if appropriate.
        e.Effect = e.AllowedEffect
    End Sub

    Private Sub ListViewDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewExComputer.DragOver

        ' Retrieve the client coordinates of the mouse pointer.
        Dim targetPoint As Point = Me.ListViewExComputer.PointToClient(New Point(e.X, e.Y))

        ' Retrieve the index of the item closest to the mouse pointer.
        Dim targetIndex As Integer = Me.ListViewExComputer.InsertionMark.NearestIndex(targetPoint)

        ' Confirm that the mouse pointer is not over the dragged item.
        If targetIndex > -1 Then

            ' Determine whether the mouse pointer is to the left or  
            ' the right of the midpoint of the closest item and set 
            ' the InsertionMark.AppearsAfterItem property accordingly.
            Dim targetBounds As Rectangle = ListViewExComputer.GetItemRect(targetIndex)
            ' The division gives a Double, so the midpoint test is made in floating point: an item
            ' at Left 20 with Width 100 switches to "after" once X exceeds 70.
            If targetPoint.X > targetBounds.Left + (targetBounds.Width / 2) Then
                ListViewExComputer.InsertionMark.AppearsAfterItem = True
            Else
                ListViewExComputer.InsertionMark.AppearsAfterItem = False
            End If
        End If

        ' Set the location of the insertion mark. If the mouse is  
        ' over the dragged item, the targetIndex value is -1, and 
        ' the insertion mark disappears.
        Me.ListViewExComputer.InsertionMark.Index = targetIndex
    End Sub

    Private Sub ListViewDragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewExComputer.DragLeave
        ' Remove the insertion mark from the ListView control when the 
        ' dragged item moves outside of the ListView control.
        Me.ListViewExComputer.InsertionMark.Index = -1

    End Sub
End Class
