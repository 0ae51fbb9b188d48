' Builds a PowerShell module from .ps1 scripts the user picks, over a series of wizard pages:
' choose a start folder, tick scripts in a tree, review a token-based analysis grid, fill a
' manifest property grid, then reach a finish page. The work runs as each page is entered. The
' script page fills the tree. The analysis page grades the ticked files into DataGridViewXScript.
' The manifest page shows a fresh ManifestProperties. The finish page merges the ticked grid rows
' into a .psm1 file and runs a built New-ModuleManifest command for the .psd1. Failure text
' travels through the _publishError field to the finish page summary.
Imports DevComponents.DotNetBar
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports TracerX

Namespace MainApp.Form
''' <summary>
''' Fields carry state from page to page. _rootNodeKey links tree keys to the start path,
''' _selectCount gates the script page, _selectedScripts sizes the source list that publishing reads
''' back from the grid, and _publishError holds the text shown after a failure. Grid columns are
''' addressed only by index: 0 checkbox, 1 status image, 2 file name without extension, 3 syntax
''' mark, 4 executing mark, 5 function count, 6 folder. Reordering the columns means changing every
''' one of those indexes.
''' </summary>
Friend Class PublishToModuleWizard
    ''' <summary>
    ''' Number of files Addfile placed in the tree during one search; SearchFolder resets it and
    ''' disables the tree when it stays zero.
    ''' </summary>
    Private _fileCount As Integer
    ''' <summary>
    ''' Start path with any trailing backslash removed. It is both the key and the text of the
    ''' tree's root node, and it is the prefix stripped from each file path before addnode splits
    ''' the rest into folder levels.
    ''' </summary>
    Private _rootNodeKey As String
    ''' <summary>
    ''' Read by SearchFolder between files; when True the search stops at that file.
    ''' </summary>
    Private _isCancelled As Boolean= False
    ''' <summary>
    ''' Number of checked file leaves. tvwSelectScripts_AfterCheck adds or subtracts one per leaf
    ''' check change, and a value of zero keeps Next off on the script page.
    ''' </summary>
    Private _selectCount As integer= 0
    ''' <summary>
    ''' When True, AfterCheck assigns each child's Checked state even when it already matches the
    ''' parent; SearchFolder resets it to False before each search.
    ''' </summary>
    Private _isForceCheck As Boolean= False
    ''' <summary>
    ''' First folder of the PowerShell module path, filled by IsValidPSModulePath and used by
    ''' PublishToModule as the parent of the module folder.
    ''' </summary>
    Private _modulePath As String= ""
    ''' <summary>
    ''' errorMsg goes into the failure summary; a non-empty errorExtended makes the details button
    ''' visible and is what that button shows. Both strings start as Nothing, which VB's = and
    ''' &lt;&gt; treat like an empty string, so the checks against "" hold before anything is set.
    ''' </summary>
    Private _publishError As PublishError
    ''' <summary>
    ''' This and _selectedFunctions are totals over the ticked grid rows, recomputed from scratch by
    ''' UpdateAnalysisCounts.
    ''' </summary>
    Private _selectedScripts As Integer= 0
    Private _selectedFunctions As Integer= 0
    ''' <summary>
    ''' When True, LoadAnalyisList adds rows only for scripts that passed every check;
    ''' chkFilterFunctionsOnly sets it.
    ''' </summary>
    Private _filterPassAnalysisOnly As Boolean= False
    ''' <summary>
    ''' Select-all box created in code; WizardForm_Load places it 3 pixels in from the grid's
    ''' top-left corner, over the header of the checkbox column.
    ''' </summary>
    Private WithEvents cbCheckUncheckALL As CheckBox = new CheckBox With { _
            .Text = "", _
            .AutoSize = True _
        }
    ''' <summary>
    ''' Set by CreateModule when it cuts a signature block out of a script; PublishToModule clears
    ''' it before each publish and adds a warning to the summary when it ends True.
    ''' </summary>
    Private isRemoveSignature As Boolean = False
    
    ''' <summary>
    ''' Result of AnalyzeScript for one tree leaf, which LoadAnalyisList turns into one grid row. A
    ''' non-Nothing Exception means tokenizing threw; the counts and flags then keep their defaults
    ''' of zero and False.
    ''' </summary>
    Public Structure FileAnalysis
        Public functionCount As Long
        ''' <summary>
        ''' True when a Command token appears outside every function or filter body.
        ''' </summary>
        Public isExecutingCommands As Boolean
        ''' <summary>
        ''' True when the second tokenize pass reports errors, or leaves its error collection as
        ''' Nothing.
        ''' </summary>
        Public hasSyntaxError As Boolean
        Public ErrorList As Collection(Of PSParseError)
        Public Exception As Exception
        ''' <summary>
        ''' TreeEntry taken from the leaf's Tag; its Content becomes the tooltip of the name cell.
        ''' </summary>
        Public fileInfo As TreeEntry
        ''' <summary>
        ''' The leaf's FullPath, which matches the path on disk because the root text is the start
        ''' path and each child text is one path segment joined by the tree's backslash separator.
        ''' </summary>
        Public filePath As String
    End Structure

    Private Structure PublishError
        Public errorMsg As String
        Public errorExtended As String
    End Structure
    
    ''' <summary>
    ''' InitializeComponent creates the designer controls; the select-all checkbox is added
    ''' afterwards in WizardForm_Load because its position depends on the grid.
    ''' </summary>
    Sub New ()
        InitializeComponent()
    End Sub
    
    ''' <summary>
    ''' The publish already ran when the finish page was entered, so this handler only returns OK as
    ''' the dialog result and closes the form.
    ''' </summary>
    Private Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Wizard1.FinishButtonClick
        Me.TopMost = False
        DialogResult= DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Runs each page's work when the page is entered, not when it is left. The OldPage checks skip
    ''' the rebuild when the user steps back with Back from the following page: returning from
    ''' analysis keeps the tree and its ticks, and returning from the manifest page keeps the grid.
    ''' Entering the finish page always publishes. Exceptions are logged and shown, and the page
    ''' change still goes ahead because e.Cancel is not set here.
    ''' </summary>
    Private Sub Wizard1_WizardPageChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.WizardCancelPageChangeEventArgs) Handles Wizard1.WizardPageChanging
        Try              
            If e.NewPage Is WizardPageScope Then
                If txtStartPath.Text = "" Then
                    WizardPageScope.NextButtonEnabled= eWizardButtonState.False
                Else
                    WizardPageScope.NextButtonEnabled= eWizardButtonState.True
                End If

            ElseIf e.NewPage Is WizardPageSelectScripts Then
                If e.OldPage IsNot WizardPageAnalysis Then   
                    ' Next stays off until AfterCheck counts at least one ticked file.
                    WizardPageSelectScripts.NextButtonEnabled= eWizardButtonState.False
                    PopulateSelectScripts()   
                End If
            
            ElseIf e.NewPage Is WizardPageAnalysis Then 
                If e.OldPage IsNot WizardPageManifest 
                    ' Next stays off until GetSelectScript counts at least one ticked row.
                    WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.False
                    PerformAnalysis()
                End If
                
            ElseIf e.NewPage Is WizardPageManifest Then
                If e.OldPage IsNot WizardPageFinish Then
                    If txtModuleName.Text = "" Then
                        WizardPageManifest.NextButtonEnabled= eWizardButtonState.False
                    Else
                        WizardPageManifest.NextButtonEnabled= eWizardButtonState.True
                    End If
                    PopulateManifestProperties()
                    ' Puts the selection on the Author row. FindPropertyGridItem climbs from the
                    ' current selection, so it needs the SelectedObject that
                    ' PopulateManifestProperties has just assigned.
                    Me.grdManifest.SelectedGridItem= FindPropertyGridItem(Me.grdManifest, "Author")
                End If

            ElseIf e.NewPage Is WizardPageFinish
                ' PublishToModule writes the files and fills the finish page labels; a failure is
                ' reported there and does not block the page change.
                PublishToModule()
                
            End If
        
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            MessageBoxEx.Show("Unhandled exception occurred: " & ex.Message & vbCrLf & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), ""), "Publish to Module Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Next on the first page stays off until txtStartPath has text. The select-all box is added to
    ''' the analysis page and brought to front so the grid does not cover it.
    ''' </summary>
    Private Sub WizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        WizardPageScope.NextButtonEnabled = eWizardButtonState.False
        ' Example: a grid at (12, 40) puts the box at (15, 43).
        cbCheckUncheckALL.Location = New System.Drawing.Point((Me.DataGridViewXScript.Location.X + 3), (Me.DataGridViewXScript.Location.Y + 3))
        Me.WizardPageAnalysis.Controls.Add(Me.cbCheckUncheckALL)
        Me.cbCheckUncheckALL.BringToFront()
    End Sub

    ''' <summary>
    ''' Lets the user pick the start folder in a dialog rooted at My Computer. The pick is checked
    ''' with GlobalData.TestPathPermission: UndefinedError brings up an error box, while
    ''' ReadOnlyError and NoError are accepted without a message.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim res As DialogResult
        
        FolderBrowserDialog1.RootFolder= System.Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.Description= "Select a starting path to search for PowerShell scripts."
        FolderBrowserDialog1.ShowNewFolderButton= false
        ' The dialog is preset only when TestPathPermission reports more than UndefinedError for the
        ' typed path.
        If txtStartPath.Text.Trim() <> "" And GlobalData.TestPathPermission(txtStartPath.Text.Trim()) > GlobalData.AutoSaveError.UndefinedError Then
            FolderBrowserDialog1.SelectedPath= txtStartPath.Text.Trim()
        Else
            ' An empty SelectedPath lets the dialog open at its root folder.
            FolderBrowserDialog1.SelectedPath= ""
        End If
        
        ' Show the folder browser dialog
        res= FolderBrowserDialog1.ShowDialog()
        If res = DialogResult.OK
            ' The text is set before the check, so an invalid pick still fills the box and enables
            ' Next through txtStartPath_TextChanged. PopulateSelectScripts checks the path again
            ' when the next page is entered.
            txtStartPath.Text = FolderBrowserDialog1.SelectedPath
            If txtStartPath.Text.Length > 0 Then
                Select Case GlobalData.TestPathPermission(txtStartPath.Text)
                    Case GlobalData.AutoSaveError.ReadOnlyError
            
                    Case GlobalData.AutoSaveError.NoError    
                        
                    Case GlobalData.AutoSaveError.UndefinedError
                        MessageBoxEx.Show("Start path does not exist.", "Publish Scope", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps Next on the scope page in step with the box: only an empty string disables it, so text
    ''' made only of spaces still enables it.
    ''' </summary>
    Private Sub txtStartPath_TextChanged(sender As Object, e As EventArgs) Handles txtStartPath.TextChanged
        If txtStartPath.Text = "" Then
            WizardPageScope.NextButtonEnabled= eWizardButtonState.False
        Else
            WizardPageScope.NextButtonEnabled= eWizardButtonState.True
        End If
    End Sub
    
    ''' <summary>
    ''' Cascades a folder's check state to its children and keeps _selectCount equal to the number
    ''' of checked files. Setting a child's Checked raises AfterCheck again for that child, so a
    ''' folder check recurses down to every leaf, and each leaf changes the count by one. Example:
    ''' checking a folder with three unchecked files raises three leaf events and moves the count
    ''' from 0 to 3. A leaf already in the new state raises no change. Next is enabled only while
    ''' the count is above zero.
    ''' </summary>
    Private Sub tvwSelectScripts_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSelectScripts.AfterCheck
        Try
            tvwSelectScripts.SuspendLayout()
               
            ' Only nodes without children, which addnode creates for files, change the count.
            If e.Node.Nodes.Count > 0 Then
                ' Enumerate all file entries
                For Each tn As TreeNode In e.Node.Nodes
                    ' Set their checked to parents (only used when parent is clicked manually)
                    If tn.Checked <> e.Node.Checked Then
                        tn.Checked = e.Node.Checked
                    End If
                    If _isForceCheck Then
                        tn.Checked= e.Node.Checked
                    End If
                Next
            Else
                ' Calculate total number of files to analyze
                If e.Node.Checked Then
                    _selectCount += 1
                Else
                    _selectCount -= 1
                End If
            End If
               
            tvwSelectScripts.ResumeLayout()
                
            If _selectCount= 0
                WizardPageSelectScripts.NextButtonEnabled= eWizardButtonState.False
            Else
                WizardPageSelectScripts.NextButtonEnabled= eWizardButtonState.True
            End If
        
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub txtModuleName_TextChanged(sender As Object, e As EventArgs) Handles txtModuleName.TextChanged
        If txtModuleName.Text = "" Then
            WizardPageManifest.NextButtonEnabled= eWizardButtonState.False
        Else
            WizardPageManifest.NextButtonEnabled= eWizardButtonState.True
        End If
    End Sub

    ''' <summary>
    ''' Sets every row's checkbox to the select-all state, including rows that failed analysis, then
    ''' recounts and gates Next on the analysis page. chkFilterFunctionsOnly clears this box before
    ''' it regrades, so a checked box runs this handler and unticks the old rows just before the
    ''' grid is rebuilt.
    ''' </summary>
    Private Sub cbCheckUncheckALL_CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbCheckUncheckALL.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        Try
            DataGridViewXScript.SuspendLayout()
            For Each dr As DataGridViewRow In DataGridViewXScript.Rows
                        
                If cbCheckUncheckALL.Checked Then
                    TryCast(dr.Cells(0), DataGridViewCheckBoxCell).Value = True
                Else
                    TryCast(dr.Cells(0), DataGridViewCheckBoxCell).Value = False
                End If
            Next
            DataGridViewXScript.ResumeLayout()
            ' Totals are recomputed from the cells rather than adjusted, so they stay right
            ' whatever mix of rows was ticked before.
            UpdateAnalysisCounts()
            If _selectedScripts= 0
                WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.False
            Else
                WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.True
            End If
            
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the long text of the last failure; PublishToModule makes this button visible only
    ''' after a failure that set errorExtended.
    ''' </summary>
    Private Sub cmdShowErrorDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowErrorDetails.Click
        MessageBoxEx.show(_publishError.errorExtended, "Publish Error Details", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Toggling the filter rebuilds the whole grid from the tree's checked leaves. Manual row ticks
    ''' are lost, and each row gets its default tick again from the analysis.
    ''' </summary>
    Private Sub chkFilterFunctionsOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilterFunctionsOnly.CheckedChanged
        Me.cbCheckUncheckALL.Checked= False
        If Me.chkFilterFunctionsOnly.Checked Then
            _filterPassAnalysisOnly= True
        Else
            _filterPassAnalysisOnly= False
        End If
        PerformAnalysis()
    End Sub
    
    ''' <summary>
    ''' Recounts from scratch: each row whose column 0 value is True adds one script plus its column
    ''' 5 function count. Column 5 holds the count as text, and VB's late-bound addition adds it as
    ''' a number. Example: ticked rows with "2" and "3" give 2 scripts and 5 functions.
    ''' PublishToModule sizes its source array from _selectedScripts, so this must run after every
    ''' tick change.
    ''' </summary>
    Private Sub UpdateAnalysisCounts()
        _selectedScripts= 0
        _selectedFunctions= 0
        For Each dr As DataGridViewRow In DataGridViewXScript.Rows
            ' A cell value of Nothing converts to False, so rows never ticked are not counted.
            If CBool((TryCast(dr.Cells(0), DataGridViewCheckBoxCell)).Value)
                _selectedScripts += 1
                _selectedFunctions+= dr.Cells(5).Value
            End If
        Next
        lblTotals.Text= "Selected scripts: " & _selectedScripts.ToString() & "  functions: " & _selectedFunctions.ToString()
    End Sub
    
    ''' <summary>
    ''' Breadth-first search of the property grid's item tree for the first item whose Label equals
    ''' item_label exactly. It climbs from the current selection to the root, then uses a VB
    ''' Collection as a queue: take the first entry, test it, and append its children. Returns
    ''' Nothing when no label matches. It needs a current selection, because the climb starts from
    ''' SelectedGridItem.
    ''' </summary>
    Public Function FindPropertyGridItem(pg As PropertyGrid, item_label As String) As GridItem
        Dim item As GridItem = pg.SelectedGridItem
        Dim parent As GridItem
        Dim next_item As Object

        ' Find the base of the tree.
        Do While Not (item.Parent Is Nothing)
            item = item.Parent
        Loop

        ' Search the tree.
        Dim items_to_process As New Collection
        items_to_process.Add(item)
        Do While items_to_process.Count <> 0
            ' Take the first item from the collection.
            parent = items_to_process(1)
            ' Removing the entry just taken lets the loop end once every item has been tested.
            items_to_process.Remove(1)

            ' See if this item is the one we're looking for.
            If parent.Label = item_label Then Return parent

            ' Check the item's GridItems collection.
            For Each next_item In parent.GridItems
                items_to_process.Add(next_item)
            Next next_item
        Loop

        ' If we get here, we didn't find the property.
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the analysis grid from scratch: it clears the rows, then walks the tree from the
    ''' root node found by _rootNodeKey and grades each checked leaf. Called when the analysis page
    ''' is entered and when the filter checkbox changes. Columns 3 to 5 are centred because they
    ''' hold single marks and counts.
    ''' </summary>
    Private Sub PerformAnalysis()
        Dim rtn As FileAnalysis= New FileAnalysis()

        Me.Cursor = Cursors.WaitCursor
        Try
            DataGridViewXScript.Columns(3).DefaultCellStyle.Alignment= DataGridViewContentAlignment.MiddleCenter
            DataGridViewXScript.Columns(4).DefaultCellStyle.Alignment= DataGridViewContentAlignment.MiddleCenter
            DataGridViewXScript.Columns(5).DefaultCellStyle.Alignment= DataGridViewContentAlignment.MiddleCenter
         
            DataGridViewXScript.Rows.Clear()
            ' The key indexer returns Nothing when no node has that key; GetSelectScript then does
            ' nothing and the grid stays empty.
            GetSelectScript(Me.tvwSelectScripts.Nodes.Item(_rootNodeKey))
           
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try 
        Me.Cursor = Cursors.Default
    End Sub
    
    ''' <summary>
    ''' Finds the first PSModulePath folder by asking GlobalVars._mainapp to run a PowerShell
    ''' expression that splits the variable on the platform path separator. The result is stored in
    ''' _modulePath, and the folder is created when missing. Returns True only for a non-empty
    ''' result whose folder exists or was created; an exception records the reason in _publishError
    ''' and returns False.
    ''' </summary>
    Private Function IsValidPSModulePath () As Boolean
        Dim rtn As Boolean= False
        Dim value As String= ""
        Dim dirinfo As IO.DirectoryInfo
        
        Try
            value= "$env:PSModulePath.split([IO.Path]::PathSeparator)[0]"
            ' Example: a PSModulePath of "A;B;C" on Windows yields "A".
            _modulePath= GlobalVars._mainapp.ExecuteSilentReturnString("$env:PSModulePath.split([IO.Path]::PathSeparator)[0]")
            If _modulePath <> "" Then
                If IO.Directory.Exists(_modulePath) = False Then
                    dirinfo= IO.Directory.CreateDirectory(_modulePath)
                End If
                rtn= True
            End If
            
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            _publishError.errorMsg= "Not able to determine a valid user PowerShell Module path ($PSModulePath)"
            _publishError.errorExtended= ex.Message
        End Try
        
        Return rtn
    End Function
    
    ''' <summary>
    ''' Grades one script from its PowerShell tokens: how many function and filter definitions it
    ''' has, whether any command runs outside them, and whether the parser reports syntax errors.
    ''' The file is read before the Try, so a read failure propagates to GetSelectScript, which logs
    ''' it and skips the rest of that folder's loop.
    ''' </summary>
    Private Function AnalyzeScript(node As TreeNode) As FileAnalysis
        Dim code As String= IO.File.ReadAllText(node.FullPath) 
        Dim parseErrors As Collection(Of PSParseError)= new Collection(of PSParseError)
        Dim functionCount As Integer= 0
        Dim funcDepth As Integer= 0
        Dim inFunc As Boolean= false
        Dim isExecuting As Boolean= false
        Dim rtn As FileAnalysis= new FileAnalysis
        
        ' Set all counts and flags
        rtn.functionCount = 0
        rtn.isExecutingCommands= False
        rtn.Exception= Nothing
        ' Leaves built by addnode carry in Tag the TreeEntry that Addfile created.
        rtn.fileInfo= CType(node.Tag, TreeEntry)
        rtn.filePath= node.FullPath
        
        Try
            ' Identify all function and scripts with commands outside the functions/filters
            Dim tokens As Collections.ObjectModel.Collection(Of PSToken)
            ' Functions are counted from keyword tokens "function" and "filter". Brace depth then
            ' tracks "{" and "@{" against "}" group tokens until the body closes. Any Command token
            ' seen at depth zero marks the script as executing on import. For example, "function f {
            ' if ($x) { g } }; Write-Host hi" gives one function, ignores g and flags Write-Host.
            tokens= PSParser.Tokenize(code, [parseErrors])
            For Each token As PSToken In tokens
                ' Find all function/filter
                If (token.Type= PSTokenType.Keyword) _
                    And (token.content.ToLower() = "function" _
                        Or token.content.ToLower() = "filter") Then
                    ' Found a function, increment count
                    inFunc= true
                    functionCount += 1
                Else
                    ' If we are already in a function
                    If inFunc
                        ' Track depth for each if, for, foreach, while, etc.. block                    
                        If (token.type= PSTokenType.GroupStart) And (token.Content = "{" Or token.Content = "@{") Then
                            ' Both "{" and "@{" are counted, since each is closed by "}", while
                            ' "$(" is not. A nested function keyword adds to functionCount
                            ' without touching the depth.
                            funcDepth += 1
                        End If
                        
                        ' The body ends when depth returns to zero. Tokens between the keyword and
                        ' the first brace, such as the name and a "(...)" parameter list, do not
                        ' change depth, so "function f($a) { }" goes 0, 1, 0.
                        If (token.type= PSTokenType.GroupEnd) And (token.Content = "}") Then
                            funcDepth -= 1
                            If funcDepth= 0
                                inFunc= false
                            End If
                        End If
                        
                    ' Else, check for executable script (commands outside functions/filters)
                    Else 
                        ' Outside a body only Command tokens count. A top-level "$x = 1" or a
                        ' param keyword does not mark the script as executing.
                        If token.type= PSTokenType.Command Then
                            isExecuting= true
                        End If
                    End If 
                End If
            Next
            
            If Me.Text = ""
                return Nothing
            End If
            
            ' Get error list
            Dim errors As Collection(Of PSParseError)= Nothing
            ' Tokenizes a second time into a fresh Nothing collection. If the call leaves it
            ' Nothing, the file is marked as having a syntax error with no details.
            tokens = PSParser.Tokenize(code, [errors])
            If errors IsNot Nothing Then
                If errors.Count > 0 Then
                    rtn.hasSyntaxError= True
                    rtn.ErrorList= errors
                Else
                    rtn.hasSyntaxError= False
                    rtn.ErrorList= Nothing
                End If
            Else
                rtn.hasSyntaxError= True
                rtn.ErrorList= Nothing
            End If    
            
            
            ' Counts are stored only after both passes succeed, so an exception leaves
            ' functionCount at 0 and isExecutingCommands False, and LoadAnalyisList shows the
            ' exception instead.
            rtn.functionCount= functionCount
            rtn.isExecutingCommands= isExecuting
            
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            rtn.Exception= ex
        End Try
        
        Return rtn
    End Function
    
    ''' <summary>
    ''' Writes the module file by concatenating the source scripts in the given order, each wrapped
    ''' in #region and #endregion lines that name its source path. A signature block found after the
    ''' start of a script is cut off and sets isRemoveSignature. Returns True when every file was
    ''' written. On an exception the reason goes to _publishError, any open streams are closed, and
    ''' the partly written file stays on disk.
    ''' </summary>
    Private Function CreateModule (DestinationFileName As String, ParamArray srcFiles() As String) As Boolean
        Dim file As String= ""
        Dim txt As String= ""
        Dim rdr As System.IO.StreamReader
        Dim wtr As System.IO.StreamWriter
        Dim bok As Boolean = False
        
        Try
            ' If module already exists and we get this far, means user wants to overwrite it, so delete existing script
            If IO.File.Exists(DestinationFileName) Then
                ' The delete matters because the writer below opens in append mode; without it the
                ' new scripts would land after the old module content.
                IO.File.Delete(DestinationFileName)
            End If

            ' Create wtr using DestinationFileName (create new file)
            wtr = New System.IO.StreamWriter(DestinationFileName, True)
            
            ' Loop while there is a script to append
            For Each file In srcFiles
                
                ' Write region start
                txt= "#region Originating script: '" & file & "'"
                wtr.WriteLine(txt)
                
                ' Open each script read and append it to the wtr stream's file
                rdr= New System.IO.StreamReader(file)
                
                ' Remove Code Signature from Script before appending it to module
                Dim ScriptData As String  = rdr.ReadToEnd() ' read the entire file
                ' The search is case-insensitive because both sides are lowered. Example: a marker
                ' at index 500 keeps characters 0 to 498. A marker at index 0, or none at all
                ' (-1), leaves the text whole.
                Dim first_SIG As Integer = ScriptData.ToLower().IndexOf("# SIG # Begin signature block".ToLower()) ' get the position for the indexof function

                If (first_SIG > 0)
                    ScriptData = ScriptData.Substring(0, first_SIG - 1) ' get the data from before the indexof number less 1
                    isRemoveSignature = True
                End If

                ' Each script is followed by one extra line break before its region end line.
                wtr.Write(ScriptData & Environment.NewLine) ' write the modified data

                ' Write region end
                txt= "#endregion Originating script: '" & file & "'"
                wtr.WriteLine(txt)
                
                ' Write file contents followed by a couple lines
                wtr.Write(rdr.ReadToEnd() & Environment.NewLine)
                rdr.Close()
            Next
            wtr.Close()
            
            ' Set only after the writer is closed, so True means the whole file was flushed and
            ' closed.
            bok = True
            
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            _publishError.errorMsg= "Error creating '" & DestinationFileName & "'."
            _publishError.errorExtended= ex.Message
            ' rdr and wtr are assigned only inside the Try, so either may still be Nothing here;
            ' the checks keep Close from being called on Nothing.
            If rdr IsNot Nothing Then rdr.Close()
            If wtr IsNot Nothing Then wtr.Close()
        End Try

        Return bok
    End Function
    
    ' New-ModuleManifest
    '  -Path demomodule.psd1
    '  -ModuleToProcess demomodule.psm1
    '  -Author
    '  -CompanyName
    '  -Copyright
    '  -ModuleVersion 1.0
    '  -GUID
    '  -Description 'This a test module'
    '  -RequiredAssemblies
    '  -ProcessorArchitectures
    '  -RequiredModules  
    '  -NestedModules
    '  -FunctionsToExport
    '  -CmdletsToExport 
    '  -VariablesToExport 
    '  -AliasesToExport 
    '  -ModuleList
    '  -FileList
    '  -PrivateData
    Private Sub PublishToModule()
        ' Runs when the finish page is entered. It resolves the module folder, asks before
        ' overwriting an existing module of the same name, writes <name>.psm1 from the ticked grid
        ' rows, then builds and runs New-ModuleManifest for <name>.psd1. Every outcome ends in the
        ' Finally block, which writes either the success text with an Import-Module example, or
        ' the failure text from _publishError plus the details button when there is extended text.
        Dim cmd As String= ""
        Dim cancel As Boolean= false
        Dim module_exist As Boolean= False
        Dim final_msg As String= ""
        Dim module_path As String= ""
        Dim module_name As String= ""
        Dim module_desc As String= ""
        Dim module_fullname As String = ""
        ' Cleared because CreateModule only ever sets it, so a value from an earlier publish must
        ' not carry into this summary.
        isRemoveSignature = False
        
        Me.Cursor = Cursors.WaitCursor
        Try
            If IsValidPSModulePath () Then
                module_name = Me.txtModuleName.Text
                ' Example: _modulePath "X:\M" and name "Tools" give the folder "X:\M\Tools" and
                ' the file "X:\M\Tools\Tools.psm1".
                module_fullname = _modulePath & "\" & module_name
                ' Verify if module already exists
                If IO.Directory.Exists(module_fullname) Then
                    ' Yes deletes the folder's files, keeps any subfolders and reuses the folder.
                    ' No sets both cancel and module_exist, which the summary reports as cancelled
                    ' rather than failed.
                    If MessageBoxEx.Show("Module already found with the same name. Do you want to overwrite the current one?", "Publish Module", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                        ' Delete all files in the folder
                        For Each fstr As String In IO.Directory.GetFiles(module_fullname)
                            IO.File.Delete(fstr)
                        Next
                    Else
                        cancel= True
                        module_exist= True
                    End If
                Else
                    ' Create folder
                    IO.Directory.CreateDirectory(module_fullname)
                End If
                
                If module_exist = False
                    ' Loop through all DataGridViewX selected items to create script entries for the module
                    Dim src(_selectedScripts -1) As String
                    Dim ci As Integer = -1
                    Dim cell As String = "" 
                    
                    For Each dr As DataGridViewRow In DataGridViewXScript.Rows
                        If CBool((TryCast(dr.Cells(0), DataGridViewCheckBoxCell)).Value) Then
                            ' Rebuilds each path from column 6 (folder) and column 2 (name without
                            ' extension) plus .ps1. Folder "X:\s" and name "a" give "X:\s\a.ps1".
                            cell= dr.Cells(6).Value + "\" + dr.Cells(2).Value + ".ps1"
                            ci += 1
                            src(ci)=cell
                         End If
                    Next
                        
                    ' Update PSM1 file from selected scripts
                    Dim strFile As String = module_fullname & "\" & module_name & ".psm1"
                    If CreateModule(strFile, src ) = False
                        cancel=True
                    Else
                        ' Create a manifest based on manifest properties text box data
                        Dim ModuleProps As ComponentModel.PropertyDescriptorCollection
                        ' Reads the edited values back through TypeDescriptor from the object
                        ' shown in grdManifest, copying each known property by name into a new
                        ' ManifestProperties; names not listed in the cases are ignored.
                        ModuleProps = ComponentModel.TypeDescriptor.GetProperties(grdManifest.SelectedObject, True)
                        Dim mprops As ManifestProperties = new ManifestProperties
                        Dim dpName As ComponentModel.PropertyDescriptor
                        Dim moduleVersion As String= "1.0.0.0"
                        Dim clrVersion As String= ""
                        Dim psVersion As String= ""
                        Dim pshVersion As String= ""
                        Dim dnVersion As String= ""
                        
                        For Each dpName In  ModuleProps
                            Select Case (dpName.Name)
                                Case "ModuleVersion"
                                    mprops.ModuleVersion= dpName.GetValue(grdManifest.SelectedObject)
                                        
                                    If mprops.ModuleVersion.Major = 0 And mprops.ModuleVersion.Minor = 0 And mprops.ModuleVersion.Build = 0 And mprops.ModuleVersion.Private = 0
                                        moduleVersion = ""
                                    Else
                                        moduleVersion = mprops.ModuleVersion.Major.ToString() & "." & mprops.ModuleVersion.Minor.ToString() & "." & mprops.ModuleVersion.Build.ToString() & "." & mprops.ModuleVersion.Private.ToString()
                                    End If                                                      
                                
                                Case "GUID"
                                    mprops.GUID= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                Case "Author"
                                    mprops.Author= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                Case "CompanyName"
                                    mprops.CompanyName= dpName.GetValue(grdManifest.SelectedObject)
                                           
                                Case "Copyright"
                                    mprops.Copyright= dpName.GetValue(grdManifest.SelectedObject)
                                            
                                Case "Description"
                                    mprops.Description= dpName.GetValue(grdManifest.SelectedObject)
                                            
                                Case "PowerShellVersion"
                                    mprops.PowerShellVersion= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                    ' This and the next two versions use only major and minor, and
                                    ' 0.0 means none. A version of 3.0 gives "3.0" and adds the
                                    ' parameter, while 0.0 leaves the parameter out.
                                    If mprops.PowerShellVersion.Major = 0 And mprops.PowerShellVersion.Minor = 0
                                        psVersion = ""
                                    Else
                                        psVersion = mprops.PowerShellVersion.Major.ToString() & "." & mprops.PowerShellVersion.Minor.ToString()
                                    End If
                                    
                                Case "PowerShellHostName"
                                    mprops.PowerShellHostName= dpName.GetValue(grdManifest.SelectedObject)
                                                            
                                Case "PowerShellHostVersion"
                                    mprops.PowerShellHostVersion= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                    If mprops.PowerShellHostVersion.Major = 0 And mprops.PowerShellHostVersion.Minor = 0
                                        pshVersion = ""
                                    Else
                                        pshVersion= mprops.PowerShellHostVersion.Major.ToString() & "." & mprops.PowerShellHostVersion.Minor.ToString()
                                    End If
                                    
                                Case "DotNetFrameworkVersion"
                                    mprops.DotNetFrameworkVersion= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                    If mprops.DotNetFrameworkVersion.Major = 0 And mprops.DotNetFrameworkVersion.Minor = 0
                                        dnVersion= ""
                                    Else
                                        dnVersion= mprops.DotNetFrameworkVersion.Major.ToString() & "." & mprops.DotNetFrameworkVersion.Minor.ToString()
                                    End If
                                    
                                Case "CLRVersion"
                                    mprops.CLRVersion= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                    ' The CLR version keeps all four parts, like ModuleVersion.
                                    If mprops.CLRVersion.Major = 0 And mprops.CLRVersion.Minor = 0 And mprops.CLRVersion.Build = 0 And mprops.CLRVersion.Private = 0
                                        clrVersion= ""
                                    Else
                                        clrVersion= mprops.CLRVersion.Major.ToString() & "." & mprops.CLRVersion.Minor.ToString() & "." & mprops.CLRVersion.Build.ToString() & "." & mprops.CLRVersion.Private.ToString()
                                    End If
                                    
                                Case "ProcessorArchitecture"
                                    mprops.ProcessorArchitecture= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "RequiredModules"
                                    mprops.RequiredModules= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                Case "RequiredAssemblies"
                                    mprops.RequiredAssemblies= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "ScriptsToProcess"
                                    mprops.ScriptsToProcess= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "TypesToProcess"
                                    mprops.TypesToProcess= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "FormatsToProcess"
                                    mprops.FormatsToProcess= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "NestedModules"
                                    mprops.NestedModules= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "FunctionsToExport"
                                    mprops.FunctionsToExport= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "CmdletsToExport"
                                    mprops.CmdletsToExport= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "VariablesToExport"
                                    mprops.VariablesToExport= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                Case "AliasesToExport"
                                    mprops.AliasesToExport= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "ModuleList"
                                    mprops.ModuleList= dpName.GetValue(grdManifest.SelectedObject)
                                
                                Case "FileList"
                                    mprops.FileList= dpName.GetValue(grdManifest.SelectedObject)
                                    
                                Case "PrivateData"
                                    mprops.PrivateData= dpName.GetValue(grdManifest.SelectedObject)                               
                                   
                            End Select
                        Next
                    
                        
                        'Prepare manifest logic here
                        cmd= "New-ModuleManifest -path '" & module_fullname.Replace("'", "''") & "\" & module_name.Replace("'", "''") & ".psd1'"
                        ' Quoted values double each single quote, which is how a PowerShell
                        ' single-quoted string escapes one, so it's becomes 'it''s'.
                        cmd= cmd & " -ModuleToProcess '" & module_name.Replace("'", "''") & ".psm1'"
                        cmd= cmd & " -ModuleVersion " & moduleVersion
                        ' GUID and ModuleVersion are added unquoted on every run. The list-type
                        ' values below are inserted as raw PowerShell text, so they must already
                        ' be valid PowerShell syntax, such as a comma-separated list of quoted
                        ' names.
                        cmd= cmd & " -GUID " & mprops.GUID                      
                        If mprops.Author <> ""
                            cmd= cmd & " -Author '" & mprops.Author.Replace("'", "''") & "'" 
                        End If
                        If mprops.CompanyName <> "" 
                            cmd= cmd & " -CompanyName '" & mprops.CompanyName.Replace("'", "''") & "'" 
                        End If  
                        If mprops.Copyright <> "" 
                            cmd= cmd & " -Copyright '" & mprops.Copyright.Replace("'", "''") & "'" 
                        End If
                        If mprops.Description <> "" 
                            cmd= cmd & " -Description '" & mprops.Description.Replace("'", "''") & "'" 
                        End If
                        
                        If psVersion <> ""
                            cmd= cmd & " -PowerShellVersion " & psVersion
                        End If   
                        If mprops.PowerShellHostName <> ""
                            cmd= cmd & " -PowerShellHostName " & mprops.PowerShellHostName
                        End If
                        If pshVersion <> ""
                            cmd= cmd & " -PowerShellHostVersion " & pshVersion
                        End If  
                        If dnVersion <> ""
                            cmd= cmd & " -DotNetFrameworkVersion " & dnVersion
                        End If
                        If clrVersion <> ""
                            cmd= cmd & " -CLRVersion " & clrVersion 
                        End If      
                        If mprops.ProcessorArchitecture <> "" 
                            cmd= cmd & " -ProcessorArchitecture " & mprops.ProcessorArchitecture
                        End If
                        
                        
                        ' For this list, and for the next five marked the same way, an empty value
                        ' is sent as @(), an empty array, rather than leaving the parameter out.
                        If mprops.RequiredModules <> "" 
                            cmd= cmd & " -RequiredModules " & mprops.RequiredModules
                        Else
                            cmd= cmd & " -RequiredModules @()" 
                        End If
                        If mprops.RequiredAssemblies <> "" 
                            cmd= cmd & " -RequiredAssemblies " & mprops.RequiredAssemblies 
                        Else
                            cmd= cmd & " -RequiredAssemblies @()" 
                        End If
                        If mprops.ScriptsToProcess <> "" 
                            cmd= cmd & " -ScriptsToProcess " & mprops.ScriptsToProcess
                        Else
                            cmd= cmd & " -ScriptsToProcess @()" 
                        End If
                        If mprops.TypesToProcess <> "" 
                            cmd= cmd & " -TypesToProcess " & mprops.TypesToProcess
                        Else
                            cmd= cmd & " -TypesToProcess @()" 
                        End If
                        If mprops.FormatsToProcess <> "" 
                            cmd= cmd & " -FormatsToProcess " & mprops.FormatsToProcess
                        Else
                            cmd= cmd & " -FormatsToProcess @()" 
                        End If
                        If mprops.NestedModules <> "" 
                            cmd= cmd & " -NestedModules " & mprops.NestedModules
                        Else
                            cmd= cmd & " -NestedModules @()" 
                        End If
          
                        ' The export lists and PrivateData are left out when empty, so
                        ' New-ModuleManifest applies its own defaults to them.
                        If mprops.FunctionsToExport <> ""
                            cmd= cmd & " -FunctionsToExport " & mprops.FunctionsToExport
                        End If         
                        If mprops.CmdletsToExport <> "" 
                            cmd= cmd & " -CmdletsToExport " & mprops.CmdletsToExport
                        End If
                        If mprops.VariablesToExport <> "" 
                            cmd= cmd & " -VariablesToExport " & mprops.VariablesToExport
                        End If
                        If mprops.AliasesToExport <> "" 
                            cmd= cmd & " -AliasesToExport " & mprops.AliasesToExport
                        End If
                        If mprops.ModuleList <> "" 
                            cmd= cmd & " -ModuleList " & mprops.ModuleList
                        Else
                            cmd= cmd & " -ModuleList @()" 
                        End If
                        If mprops.FileList <> "" 
                            cmd= cmd & " -FileList " & mprops.FileList
                        Else
                            cmd= cmd & " -FileList @()" 
                        End If
                        If mprops.PrivateData <> "" 
                            cmd= cmd & " -PrivateData " & mprops.PrivateData
                        End If
                    
                        ' RunScript fills _publishError on failure, so the summary can show the
                        ' PowerShell message.
                        If RunScript(cmd) = False
                            cancel= True
                        End If
                    End If
                End If
            Else
                ' Keeps a message that IsValidPSModulePath already set; an empty path result
                ' without an exception falls through to this generic text.
                If _publishError.errorMsg = "" Then
                    _publishError.errorMsg= "Not able to determine a valid user PowerShell Module path ($PSModulePath)"
                End If
                cancel= True
            End If
            
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            _publishError.errorMsg= "Unhandled exception occurred."
            _publishError.errorExtended= ex.Message
            cancel = True
        Finally
            ' Update the Summary UI
            If cancel= False
                ' The summary is built with <p> and <b> tags for lblSummary.
                module_desc= "<p>Publish to module succeeded.</p>"
                If _selectedScripts= 1 
                    module_desc= module_desc & "<p>" & _selectedScripts.ToString() & " script added to '" & module_name & "' module.</p>"
                Else
                    module_desc= module_desc & "<p>" & _selectedScripts.ToString() & " scripts added to <b>" & module_name & "</b> module.</p>"
                End If
                
                module_desc= module_desc & "<p>Location: " & module_fullname & "</p>"
                If isRemoveSignature
                    module_desc= module_desc & "<p>Warning: One or more code signatures were detected in source scripts and were not included in the module. Please reapply a new code signature if you want this module signed by opening the PSM1 file associated with the module in the Code Editor and using the CodeSign tab.</p>"
                End If
                
                ' Show the "Show Error Details" button only if there is an error
                Me.cmdShowErrorDetails.Visible= False
            
                Me.imgInfo.Visible = True
                Me.lblInfo.Visible= True
                Me.lblInfo2.Visible= True
                Me.lblExample.Visible= True
                
                Me.lblSummary.Text= module_desc
                
                ' Import-Module by bare name finds the module because the folder and the .psm1
                ' share that name under the first PSModulePath folder.
                Me.lblExample.Text= "Import-Module " & module_name
                
            Else
                ' module_exist is True only when the user declined to overwrite, which is reported
                ' as a cancel with no error text.
                If module_exist = False
                    final_msg= "<p>Publish to module failed.</p>"
                    final_msg= final_msg & "<p>" & _publishError.errorMsg & "</p>"
                Else
                    final_msg= "<p>Publish to module was cancelled.</p>"
                End If
                
                Me.lblSummary.Text= final_msg
                If _publishError.errorExtended <> "" Then
                    ' Show the "Show Error Details" button only if there is an error
                    Me.cmdShowErrorDetails.Visible= True
                End If
                
                Me.imgInfo.Visible = False
                Me.lblInfo.Visible= false
                Me.lblInfo2.Visible= false
                Me.lblExample.Visible= false
            End If
        End Try
        Me.Cursor = Cursors.Default
    
    End Sub
    
    ''' <summary>
    ''' Runs the manifest command through GlobalVars._mainapp.ExecuteSilent and treats a Nothing
    ''' result as failure. On failure it fetches $error[0] the same way; when its base object is a
    ''' ParseException or an ErrorRecord, it copies the message and position text into
    ''' _publishError, and other types leave errorMsg unset here. Returns True only when the command
    ''' returned a collection, even an empty one.
    ''' </summary>
    Private Function RunScript (scriptText As String) As Boolean
        Dim STDOutStr As String = ""
        Dim m_runspace As Runspace = RunspaceFactory.CreateRunspace()
        Dim Results As Collection(Of PSObject) = Nothing
        Dim Type As String
        Dim PSError As ErrorRecord
        Dim PSParseError As ParseException
        Dim bok As Boolean = False
        
        Try
            Results = GlobalVars._mainapp.ExecuteSilent(scriptText)
            If Results Is Nothing
                Results = GlobalVars._mainapp.ExecuteSilent("$error[0]")
                ' The type name is compared in lower case, so "ParseException" matches
                ' "parseexception".
                Type = Results(0).BaseObject.GetType.Name.ToLower()
                If Type = "parseexception"
                    PSParseError = Nothing
                    PSParseError = Results(0).BaseObject
                    _publishError.errorMsg= "Error occurred creating the manifest."
                    _publishError.errorExtended= PSParseError.ErrorRecord.Exception.Message & vbCrLf & PSParseError.ErrorRecord.InvocationInfo.PositionMessage 
                Else
                    If Type = "errorrecord"
                        PSError = Nothing  
                        PSError = Results(0).BaseObject
                        _publishError.errorMsg= "Error occurred creating the manifest."
                        _publishError.errorExtended= PSError.Exception.Message & vbCrLf & PSError.InvocationInfo.PositionMessage 
                    End If
                End If
            Else
                bok = True
            End If
            
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            _publishError.errorMsg= "Error occurred creating the manifest."
            _publishError.errorExtended= ex.Message
        End Try
        m_runspace.Dispose()
        
        Return bok
    End Function
    
    ''' <summary>
    ''' Refuses a start path that TestPathPermission reports as UndefinedError before searching. The
    ''' page still opens, with Next off and the previous tree left as it was.
    ''' </summary>
    Private Sub PopulateSelectScripts ()
        If GlobalData.TestPathPermission(txtStartPath.Text) = GlobalData.AutoSaveError.UndefinedError
            MessageBoxEx.Show("Publish scope is invalid.", "Publish Scope", MessageBoxButtons.OK, MessageBoxIcon.Error)
            return
        End If

        Me.Cursor = Cursors.WaitCursor
        
        SearchFolder(txtStartPath.Text)

        Me.Cursor = Cursors.Default
    End Sub
    
    ''' <summary>
    ''' Rebuilds the tree. It resets the counters, makes the root node from the trimmed start path,
    ''' lists *.ps1 files (recursively when chkIncludeSubdir is checked) and adds each one through
    ''' Addfile. Application.DoEvents runs between files. An access-denied error while listing shows
    ''' a message and leaves only the root node. Otherwise the tree is disabled when no file was
    ''' added, and fully expanded when some were.
    ''' </summary>
    Private Sub SearchFolder(path As String)
        Dim pstr As String
         
        tvwSelectScripts.Enabled= True 
        ' Process any application messages to avoid interface to freeze, display slower results as well as prevent DialogBox to show up multiple times
        Application.DoEvents()
        
        Try
            _selectCount=0
            tvwSelectScripts.Nodes.Clear()
            ' The trailing backslash is dropped so the key matches the prefix removed from file
            ' paths. "X:\s\" becomes "X:\s", and "X:\s\a.ps1" then leaves "\a.ps1" for addnode.
            If txtStartPath.Text.Trim.EndsWith("\")
                _rootNodeKey = txtStartPath.Text.Trim.Substring(0, txtStartPath.Text.Trim.Length - 1)
            Else
                _rootNodeKey = txtStartPath.Text.Trim
            End If
            ' Image index 0 is shared with the folder nodes; file leaves use 3.
            tvwSelectScripts.Nodes.Add(_rootNodeKey, _rootNodeKey, 0)
            _fileCount = 0
            
            Dim fstr As String= ""
            fstr= "*.ps1"
            
            _isForceCheck= False
            _selectCount=0
            
            Dim files() As String= Nothing
            Dim allFiles2 As String()= Nothing
            Try
                ' This first listing catches UnauthorizedAccessException before any node is added;
                ' the loops below list the folder again to add the files.
                If chkIncludeSubdir.Checked = True
                    files = IO.Directory.GetFiles(path, fstr, IO.SearchOption.AllDirectories)
                Else
                    files = IO.Directory.GetFiles(path, fstr, IO.SearchOption.TopDirectoryOnly)
                End If
            Catch ex As UnauthorizedAccessException
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                MessageBoxEx.Show((ex.Message & vbCrLf & vbCrLf & "You have supplied a publish scope that includes directories, subdirectories or files that are not accessible." & vbCrLf & vbCrLf & "Please retry with another publish scope, relocate your scripts to a Start Path that does not contain access denial issues, or contact your Administrator to get access permissions."), "Search Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            
            If files IsNot Nothing Then
                If chkIncludeSubdir.Checked = True
                    For Each pstr In IO.Directory.GetFiles(path, fstr, IO.SearchOption.AllDirectories)
                        'Process any application messages to avoid interface to freeze 
                        Application.DoEvents()
                        If _isCancelled
                            Exit Sub
                        End If
                        
                        ' On Windows, a pattern with a three-letter extension such as *.ps1 also
                        ' matches longer extensions that start with it, such as .ps1xml, so the
                        ' extension is checked exactly.
                        If IO.Path.GetExtension(pstr).ToLower = ".ps1"
                            Addfile(pstr)
                        End If
                    Next
                Else
                    For Each pstr In IO.Directory.GetFiles(path, fstr, IO.SearchOption.TopDirectoryOnly)
                        'Process any application messages to avoid interface to freeze 
                        Application.DoEvents()
                        If _isCancelled
                            Exit Sub
                        End If
                        
                        If IO.Path.GetExtension(pstr).ToLower = ".ps1"
                            Addfile(pstr)
                        End If
                    Next
                End If
            End If
            files = Nothing

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            
        End Try
        If _fileCount = 0
            tvwSelectScripts.Enabled= False
        Else
            ' Expanding from the root makes every file leaf visible.
            tvwSelectScripts.Nodes(_rootNodeKey).ExpandAll()
        End If 
    End Sub
    
    ''' <summary>
    ''' Reads the script text with the encoding chosen by GlobalData.DetectEncoding, wraps it with
    ''' its path and timestamps in a TreeEntry, and places it in the tree. A file that cannot be
    ''' read is skipped after logging and is not counted in _fileCount.
    ''' </summary>
    Private Sub Addfile(file As String)
        Dim fileinfo As System.IO.FileInfo
        Dim txt As String = ""
        Dim col As Integer = -1
        Dim tentry As TreeEntry
        
        Try
            ' Read script file
            Try
                txt = My.Computer.FileSystem.ReadAllText(file, GlobalData.DetectEncoding(file) ).Trim()
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
            
            'Add file
            tentry= new TreeEntry
            tentry.Name= ""
            tentry.Content= ""
            tentry.Origin= ""
            tentry.Description= ""
            
            fileinfo = New System.IO.FileInfo(file)
            tentry.Origin= file
            tentry.Content = txt
            tentry.Modified = fileinfo.LastWriteTime
            tentry.Created = fileinfo.CreationTime
          
            ' Removing the root path leaves the relative part, such as "\sub\a.ps1", which addnode
            ' splits into tree levels.
            addnode(file.Replace(_rootNodeKey, ""), tvwSelectScripts.Nodes(_rootNodeKey), tentry)
            _fileCount += 1
                
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively places one file under parentnode. It splits nodedef at the first backslash,
    ''' finds or creates a child keyed by the first segment, and recurses with the rest. The last
    ''' segment becomes a file leaf holding the TreeEntry in Tag. Example: "\sub\a.ps1" splits into
    ''' "sub" and "a.ps1" because the empty segment before the leading backslash is dropped, so
    ''' a.ps1 goes under the sub node. Keys are segment text, so each folder node is created once
    ''' and later files reuse it.
    ''' </summary>
    Public Sub addnode(ByVal nodedef As String, ByVal parentnode As TreeNode, tentry As TreeEntry)
        Dim arynd() As String
        Dim aryfn() As String
        Dim foundnodes() As TreeNode
        Dim newnode As TreeNode
        
        Try
            aryfn = {"\"}
            arynd = nodedef.Split(aryfn, 2, StringSplitOptions.RemoveEmptyEntries)
            If arynd.Length > 1 Then
                foundnodes=parentnode.Nodes.Find(arynd(0).Trim(), False)
                If foundnodes.Length > 0
                    addnode(arynd(1), foundnodes(0), tentry)
                Else
                    addnode(arynd(1), parentnode.Nodes.Add(arynd(0).Trim(), arynd(0).Trim(), 0), tentry)
                End If
                
            Else
                ' Image 3 marks a file leaf; the folder nodes created above use image 0.
                newnode = parentnode.Nodes.Add(arynd(0).Trim(), arynd(0).Trim(), 3)
                newnode.SelectedImageIndex = 3
                newnode.Tag=tentry
            End If
            

        Catch ex As Exception
            MessageBoxEx.Show(ex.Message , "Populate Scripts to Select", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first walk that grades each checked leaf in tree order and adds its grid row. Nodes
    ''' with children are treated as folders and always descended into, whether or not they are
    ''' checked. Totals and the analysis page's Next button are refreshed after each folder's loop,
    ''' and the outermost call finishes last, so its refresh covers the whole grid.
    ''' </summary>
    Public Sub GetSelectScript( aNode As TreeNode )
        Dim node As TreeNode
        Dim analysis As FileAnalysis = New FileAnalysis          

        Try  
            
            ' Nothing happens when the root key is missing or the root has no children, which
            ' leaves the grid empty and Next off as set on page entry.
            If aNode IsNot Nothing
                If aNode.Nodes.Count > 0
                    For Each node In aNode.Nodes
                        If (node.Nodes.Count > 0) 
                            GetSelectScript( node )
                        Else
                            If node.Checked
                                analysis= AnalyzeScript(node)
                                LoadAnalyisList(analysis)                                
                            End If
                        End If
                    Next
                    
                    UpdateAnalysisCounts()
                    If _selectedScripts= 0
                        WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.False
                    Else
                        WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.True
                    End If
                End If
            End If     
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one FileAnalysis into at most one grid row. With the filter on, only scripts that pass
    ''' every check get a row, ticked and marked with image 0: no syntax error, no commands outside
    ''' functions, at least one function and no exception. With the filter off, every script gets a
    ''' row: image 2 and unticked for an exception, image 1 and unticked with a tooltip listing each
    ''' failed check, or image 0 and ticked when all checks pass.
    ''' </summary>
    Private Sub LoadAnalyisList(analysis As FileAnalysis)
        Dim fileInfo As TreeEntry
        Dim filePath As String
        Dim fileNoExt As String
        Dim fileDir As String
        Dim loc As String
        Dim r As Integer
        Dim c As Integer

        Try
            filePath = analysis.filePath
            fileNoExt = System.IO.Path.GetFileNameWithoutExtension(filePath)
            fileDir = IO.Path.GetDirectoryName(filePath)
            loc=""
            fileInfo= analysis.fileInfo
            
            ' Under Filter for passing analysis state
            If _filterPassAnalysisOnly
                ' Add to analysis list only if it passed the analysis [No syntax error and no exec commands outside functions]
                If analysis.isExecutingCommands= False And analysis.hasSyntaxError= False And analysis.functionCount > 0 And analysis.Exception Is Nothing
                
                    r = DataGridViewXScript.Rows.Add  
                    DataGridViewXScript.Rows(r).Cells(2).Value= fileNoExt
                    TryCast(DataGridViewXScript.Rows(r).Cells(0), DataGridViewCheckBoxCell).Value= True               
                    TryCast(DataGridViewXScript.Rows(r).Cells(1), DataGridViewImageCell).Value= ImageList1.Images.Item(0)               
                    DataGridViewXScript.Rows(r).Cells(1).ToolTipText= "Passed analysis"               
                    DataGridViewXScript.Rows(r).Cells(2).ToolTipText= fileInfo.Content
                    If analysis.hasSyntaxError
                        DataGridViewXScript.Rows(r).Cells(3).Value= "X"
                    Else
                        DataGridViewXScript.Rows(r).Cells(3).Value= " "
                    End If
                    
                    If analysis.isExecutingCommands
                        DataGridViewXScript.Rows(r).Cells(4).Value= "X"
                        DataGridViewXScript.Rows(r).Cells(4).ToolTipText= "Scripts that contain commands outside of functions or filters will execute when the module is imported."
                    Else
                        DataGridViewXScript.Rows(r).Cells(4).Value= " "
                    End If
                                    
                    ' The function count is stored as text; UpdateAnalysisCounts adds it back as a
                    ' number.
                    DataGridViewXScript.Rows(r).Cells(5).Value= analysis.functionCount.ToString()
                            
                    DataGridViewXScript.Rows(r).Cells(6).Value= fileDir
                    DataGridViewXScript.Update()
                End If 
            
            Else
                ' Under no FilterState
                ' Add to analysis list all scripts selected, * display an error icon if there was a problem running the FileAnalysis()
                r = DataGridViewXScript.Rows.Add  
                DataGridViewXScript.Rows(r).Cells(2).Value= fileNoExt
                        
                If Not analysis.Exception Is Nothing
                    TryCast(DataGridViewXScript.Rows(r).Cells(0), DataGridViewCheckBoxCell).Value= False               
                    TryCast(DataGridViewXScript.Rows(r).Cells(1), DataGridViewImageCell).Value= ImageList1.Images.Item(2)                       
                    DataGridViewXScript.Rows(r).Cells(1).ToolTipText= analysis.Exception.Message
                Else
                    ' Example: a script with two functions and a top-level Write-Host gets image
                    ' 1, no tick, and the tooltip "Executing script outside functions/filters
                    ' detected".
                    If analysis.isExecutingCommands Or analysis.hasSyntaxError Or analysis.functionCount <=0 
                        TryCast(DataGridViewXScript.Rows(r).Cells(0), DataGridViewCheckBoxCell).Value= False
                        TryCast(DataGridViewXScript.Rows(r).Cells(1), DataGridViewImageCell).Value= ImageList1.Images.Item(1)                      
                        DataGridViewXScript.Rows(r).Cells(1).ToolTipText= ""
                        If analysis.hasSyntaxError
                            DataGridViewXScript.Rows(r).Cells(1).ToolTipText= DataGridViewXScript.Rows(r).Cells(1).ToolTipText & "Syntax error detected" & vbCrLf
                        End If  
                        If analysis.isExecutingCommands
                            DataGridViewXScript.Rows(r).Cells(1).ToolTipText= DataGridViewXScript.Rows(r).Cells(1).ToolTipText & "Executing script outside functions/filters detected" & vbCrLf
                        End If
                        If analysis.functionCount <=0
                            DataGridViewXScript.Rows(r).Cells(1).ToolTipText= DataGridViewXScript.Rows(r).Cells(1).ToolTipText & "No functions/filter detected" & vbCrLf
                        End If
                    Else
                        TryCast(DataGridViewXScript.Rows(r).Cells(0), DataGridViewCheckBoxCell).Value= True   
                        TryCast(DataGridViewXScript.Rows(r).Cells(1), DataGridViewImageCell).Value= ImageList1.Images.Item(0)       
                        DataGridViewXScript.Rows(r).Cells(1).ToolTipText= "Passed analysis"                   
                    End If
                End If
                                        
                ' The whole script text becomes the tooltip of the name cell.
                DataGridViewXScript.Rows(r).Cells(2).ToolTipText= fileInfo.Content   
                If analysis.hasSyntaxError
                    DataGridViewXScript.Rows(r).Cells(3).Value= "X"
                    Dim perr As String= ""
                    ' Each parser error adds a line such as "Line: 4 Column: 9" followed by its
                    ' message. ErrorList is Nothing when the second tokenize gave no collection,
                    ' which leaves this tooltip empty.
                    If analysis.ErrorList IsNot Nothing 
                        For Each p As PSParseError In analysis.ErrorList
                            perr=perr & "Line: " & p.Token.StartLine.ToString() & " Column: " & p.Token.StartColumn.ToString() & " " & p.Message & vbCrLf
                        Next
                    End If
                    DataGridViewXScript.Rows(r).Cells(3).ToolTipText= perr
                Else
                    DataGridViewXScript.Rows(r).Cells(3).Value= " "
                End If
                
                If analysis.isExecutingCommands
                    DataGridViewXScript.Rows(r).Cells(4).Value= "X"
                    DataGridViewXScript.Rows(r).Cells(4).ToolTipText= "Scripts that contain commands outside of functions or filters will execute when the module is imported."
                Else
                    DataGridViewXScript.Rows(r).Cells(4).Value= " "
                End If
                
                DataGridViewXScript.Rows(r).Cells(5).Value= analysis.functionCount.ToString()               
                ' Column 6 keeps the folder so that PublishToModule can rebuild the full path from
                ' it and the name in column 2.
                DataGridViewXScript.Rows(r).Cells(6).Value= fileDir
                DataGridViewXScript.Update()
            End If
               
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try 

    End Sub
    
    ''' <summary>
    ''' Every entry to the manifest page shows a new ManifestProperties, so earlier values are kept
    ''' only when the page is re-entered from the finish page, where the rebuild is skipped.
    ''' </summary>
    Private Sub PopulateManifestProperties()
        grdManifest.SuspendLayout()
        Dim manifest As ManifestProperties= New ManifestProperties

        grdManifest.SelectedObject= manifest
        grdManifest.ResumeLayout()
    End Sub
    
    ''' <summary>
    ''' Toggles the checkbox on a mouse click in column 0 of a data row (RowIndex -1 is the header),
    ''' then recounts and gates Next on the analysis page.
    ''' </summary>
    Private Sub DataGridViewXScript_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewXScript.CellMouseClick
        Try
            If e.ColumnIndex = 0 And e.RowIndex >= 0
                TryCast(DataGridViewXScript.Rows(e.RowIndex).Cells(0), DataGridViewCheckBoxCell).Value = Not TryCast(DataGridViewXScript.Rows(e.RowIndex).Cells(0), DataGridViewCheckBoxCell).Value
                UpdateAnalysisCounts()
                If _selectedScripts= 0
                    WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.False
                Else
                    WizardPageAnalysis.NextButtonEnabled= eWizardButtonState.True
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        end try
    End Sub
    
    Private Sub grdManifest_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles grdManifest.PropertyValueChanged
        Dim changedGridItem As GridItem = e.ChangedItem
                
        If changedGridItem.Label = "Name"
        
        End If
    End Sub
    

End Class
End Namespace
