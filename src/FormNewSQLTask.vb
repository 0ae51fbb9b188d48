''' <summary>
''' Form collects data for new and edit task  and passes it on to SQLTaskControl
''' 
''' </summary>
''' <remarks>Don't validate here if possible. If any Sql TASK control properties have a public interface there is where
'''  data goes in and out, validation happens there
''' </remarks>
Public Class FormNewSQLTask
    Inherits DevComponents.DotNetBar.Office2007Form

    Private _parameter As String

    'public interface, goes directly to the sqltaskcontrol
    Friend Property Taskname() As String
        Get
            ' The getter returns the text untrimmed, so spaces the user types are kept. Only
            ' values assigned through the setter are trimmed.
            Return TextBoxTaskname.Text
        End Get
        Set(ByVal Value As String)
            TextBoxTaskname.Text = Value.Trim()
        End Set
    End Property
    'public interface, goes directly to the sqltaskcontrol
    Friend Property Description() As String
        Get
            Return TextBoxDescription.Text
        End Get
        Set(ByVal Value As String)
            TextBoxDescription.Text = Value.Trim()
        End Set
    End Property

    'public interface, goes directly to the sqltaskcontrol
    Friend Property Confirm() As String
        Get
            Return IIf(CheckBoxConfirm.Checked, "true", "false")
        End Get
        Set(ByVal Value As String)
            ' Any value other than exactly "false" checks the box, including "False" and "".
            CheckBoxConfirm.Checked = IIf(Value = "false", False, True)
        End Set
    End Property

    'public interface, goes directly to the sqltaskcontrol
    Friend Property Key() As String
        Get
            Return TextBoxXTaskKey.Text
        End Get
        Set(ByVal Value As String)
            TextBoxXTaskKey.Text = Value.Trim()
        End Set
    End Property

    'public interface, goes directly to the sqltaskcontrol
    Friend Property Log() As String
        Get
            Return IIf(CheckBoxLog.Checked, "true", "false")
        End Get
        Set(ByVal Value As String)
            ' Any value other than exactly "false" checks the box, including "False" and "".
            CheckBoxLog.Checked = IIf(Value = "false", False, True)
        End Set
    End Property

    ''' <summary>
    ''' Transfers the list of parameters and combo box binding choices back to the treenode
    ''' </summary>
    '''<param name="gic">grid item collection from the propertyGridControl</param>
    '''<param name="pic">SQLParameteritemCollection  DO NOT change it in here, just add to it </param>
    ''' <remarks></remarks>
    Friend Sub setupProperty(ByVal pic As SQLParameterItemCollection, ByVal gic As Windows.Forms.GridItemCollection, ByVal _readOnly As Boolean)

        Try

            If _readOnly Then
                Me.ButtonOK.Enabled = False
                Me.TextBoxTaskname.Enabled = False
                Me.TextBoxDescription.Enabled = False
                Me.DataGridViewXParameter.Enabled = False
                Me.CheckBoxConfirm.Enabled = False
                Me.CheckBoxLog.Enabled = False
            Else
                Me.ButtonOK.Enabled = True
                Me.TextBoxTaskname.Enabled = True
                Me.TextBoxDescription.Enabled = True
                Me.DataGridViewXParameter.Enabled = True
                Me.CheckBoxConfirm.Enabled = True
                Me.CheckBoxLog.Enabled = True
            End If

            Dim N As Integer
            Dim sit As SQLParameterItem
            Dim delimiter(0) As String
            Dim strArray(0) As String
            Dim inc As Boolean

            For Each sit In pic

                ' Rows.Add returns the index of the new row.
                N = Me.DataGridViewXParameter.Rows.Add

                ' Name, type and default are display-only; only the binding column is editable.
                TryCast(Me.DataGridViewXParameter.Rows(N).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
                Me.DataGridViewXParameter.Rows(N).Cells(0).Value = sit.sParameter

                TryCast(Me.DataGridViewXParameter.Rows(N).Cells(1), DataGridViewTextBoxCell).ReadOnly = True
                Me.DataGridViewXParameter.Rows(N).Cells(1).Value = sit.sType

                TryCast(Me.DataGridViewXParameter.Rows(N).Cells(2), DataGridViewTextBoxCell).ReadOnly = True
                Me.DataGridViewXParameter.Rows(N).Cells(2).Value = sit.sDefault

                delimiter(0) = ","
                strArray = delimiter
                ' The blank first item lets the user choose "no binding". It also guarantees that
                ' index 1 exists for the inserts below.
                TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Items.Add("")
                If Not gic Is Nothing Then
                    inc = False
                    Dim gi As Windows.Forms.GridItem
                    For Each gi In gic
                        ' VarType(...).ToString gives a VariantType name such as "Integer" or
                        ' "String", so a parameter type of "int" matches "Integer" through
                        ' StartsWith, case-insensitively. An empty parameter type offers every
                        ' property.
                        If VarType(gi.Value).ToString.ToLower.StartsWith(sit.sType.ToLower) Or sit.sType.ToLower = "" Then
                            TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Items.Add("[" & gi.Label & "]")
                            ' A case-insensitive match rewrites the item's stored binding to the
                            ' property's exact label casing. The combo cell's Value must equal one
                            ' of its Items exactly.
                            If sit.sProperty.ToLower = "[" & gi.Label.ToLower & "]" Then
                                inc = True
                                sit.sProperty = "[" & gi.Label & "]"
                            End If
                        End If
                    Next
                    If inc = True Then
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Value = sit.sProperty
                    ElseIf sit.sProperty <> "" Then
                        ' A saved binding that no offered property matches is still inserted, at
                        ' index 1 after the blank entry, so the cell can hold it as its value.
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Items.Insert(1, sit.sProperty)
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Value = sit.sProperty
                    Else
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Value = ""
                    End If
                Else
                    If sit.sProperty <> "" Then
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Items.Insert(1, sit.sProperty)
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Value = sit.sProperty
                    Else
                        TryCast(Me.DataGridViewXParameter.Rows(N).Cells(3), DataGridViewComboBoxCell).Value = ""
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any exception stops filling the remaining rows. It is logged and not rethrown.
            CLog.WriteLog("Error :" & (ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace))
        End Try

    End Sub
    ''' <summary>
    ''' Passes the datagridview of parameters back as a delimited string
    ''' </summary>
    ''' <value>Each row as name|X|type|X|default|X|binding, rows ended by |Z|</value>
    ''' <remarks></remarks>
    Friend ReadOnly Property Parameter() As String
        Get
            ' The string is rebuilt from the grid on every read.
            _parameter = ""

            For i As Integer = 0 To Me.DataGridViewXParameter.Rows.Count - 1
                Try

                    Dim gvxr As DataGridViewRow = Me.DataGridViewXParameter.Rows(i)
                    Dim _sProperty As String = ""
                    If gvxr.Cells(3).Value Is Nothing Then
                        _sProperty = ""
                    Else
                        _sProperty = gvxr.Cells(3).Value.ToString
                    End If

                    ' Each row is encoded as name|X|type|X|default|X|binding|Z|, for example
                    ' "@id|X|int|X|0|X|[Count]|Z|". If the name, type or default cell holds
                    ' Nothing, ToString throws, and that row is logged and left out.
                    _parameter &= gvxr.Cells(0).Value.ToString & "|X|" & gvxr.Cells(1).Value.ToString & "|X|" & gvxr.Cells(2).Value.ToString & "|X|" & _sProperty & "|Z|"

                Catch ex As Exception
                    CLog.WriteLog("Error :" & (ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace))
                End Try
            Next
            Return _parameter
        End Get
    End Property
    ''' <summary>
    ''' passes the script text to the form
    ''' </summary>
    ''' <value>Script text</value>
    ''' <remarks></remarks>
    Friend WriteOnly Property Script() As String
        Set(ByVal Value As String)
            Me.RichTextBox1.Text = Value
        End Set
    End Property

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If Me.TextBoxTaskname.Text.Trim = "" Then
            DevComponents.DotNetBar.MessageBoxEx.Show("Name field can't be blank.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The result stays None, which keeps the dialog open while the name is blank.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' DropDown style lets the user type a binding that is not in the list. CellValidating then
    ''' adds the typed text to the cell's Items so the grid accepts it.
    ''' </summary>
    Private Sub DataGridViewXParameter_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewXParameter.EditingControlShowing
        Try
            Dim comboBox As DataGridViewComboBoxEditingControl = TryCast(e.Control, DataGridViewComboBoxEditingControl)
            If comboBox IsNot Nothing Then
                'Set the ComboBox to have a DropDownStyle of DropDown.
                If comboBox.DropDownStyle <> ComboBoxStyle.DropDown Then
                    'Set to DropDown so the user can edit to textbox part of the combobox
                    comboBox.DropDownStyle = ComboBoxStyle.DropDown
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & (ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace))
        End Try
    End Sub

    Private Sub DataGridViewXParameter_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridViewXParameter.CellValidating
        Try
            Dim cboCell As DataGridViewComboBoxCell = TryCast(Me.DataGridViewXParameter.CurrentCell, DataGridViewComboBoxCell)
            If cboCell IsNot Nothing Then

                'Set values for the Datagridview from the valid Items in the ComboBoxCell
                If Not cboCell.Items.Contains(e.FormattedValue) Then
                    ' Typed text goes in at index 1, after the blank entry. The Value assignment
                    ' below picks it up from that position.
                    cboCell.Items.Insert(1, e.FormattedValue)

                    'commit any edit/isertion into the Datagridview
                    If Me.DataGridViewXParameter.IsCurrentCellDirty Then
                        ' Commit the pending edit first so the Value set next is not overwritten
                        ' by the editing control.
                        Me.DataGridViewXParameter.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                    cboCell.Value = cboCell.Items(1)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & (ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace))
        End Try
    End Sub

    Private _fullpath As String = ""
    Friend Property fullpath() As String
        Get
            ' When the path contains "#", everything from the last backslash on is dropped, for
            ' example "A\B\#x" returns "A\B".
            If _fullpath.Contains("#") Then
                Return _fullpath.Substring(0, _fullpath.LastIndexOf("\"))
            Else
                Return _fullpath
            End If

        End Get
        Set(ByVal Value As String)
            _fullpath = Value.Trim()
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

    End Sub

End Class
