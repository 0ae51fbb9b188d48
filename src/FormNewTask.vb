' Implements a dialog for creating or editing a task: a name, description and key, two yes/no
' options exchanged as the strings "true"/"false", a script text, and a grid of parameters. Each
' parameter can be bound to one of the caller's grid items or to a typed value. The caller sets
' the plain properties, then calls setupProperty to fill the grid. After the dialog closes with
' OK, it reads the grid back through Parameter as one delimited string. The OK button only closes
' the dialog when the name is not blank.
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Tree
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Management.Automation
Public Class FormNewTask
    Inherits DevComponents.DotNetBar.Office2007Form
    Friend Property Taskname() As String
        Set(ByVal Value As String)
            ' The setter trims, but the getter returns the box text as it stands, so spaces the
            ' user types are kept.
            TextBoxTaskname.Text = Value.Trim
        End Set
        Get
            Return TextBoxTaskname.Text
        End Get
    End Property
    Friend Property Description() As String
        Set(ByVal Value As String)
            TextBoxDescription.Text = Value.Trim
        End Set
        Get
            Return TextBoxDescription.Text
        End Get
    End Property
    Friend Property Confirm() As String
        Set(ByVal Value As String)
            ' Only the exact lowercase "false" unchecks the box; "False", an empty string or
            ' Nothing (which VB compares as empty) all check it.
            If Value = "false" Then
                CheckBoxConfirm.Checked = False
            Else
                CheckBoxConfirm.Checked = True
            End If
        End Set
        Get
            ' Always yields lowercase "true" or "false", so a value such as "False" comes back as
            ' "true" after a round trip.
            If CheckBoxConfirm.Checked Then
                Return "true"
            Else
                Return "false"
            End If
        End Get
    End Property
    Friend Property Key() As String
        Set(ByVal Value As String)
            TextBoxXTaskKey.Text = Value.Trim
        End Set
        Get
            Return TextBoxXTaskKey.Text
        End Get
    End Property
    Friend Property Log() As String
        Set(ByVal Value As String)
            If Value = "false" Then
                CheckBoxLog.Checked = False
            Else
                CheckBoxLog.Checked = True
            End If
        End Set
        Get
            If CheckBoxLog.Checked Then
                Return "true"
            Else
                Return "false"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Appends one grid row per item in pic without clearing existing rows, so calling it twice
    ''' duplicates the list; gic may be Nothing, in which case no bindings are offered.
    ''' </summary>
    Friend Sub setupProperty(ByVal pic As SystemParameterItemCollection, ByVal gic As GridItemCollection, ByVal _readOnly As Boolean)
        Try
            Dim _row As Integer
            Dim _item As SystemParameterItem
            Dim _assigned As Boolean
            Dim _property As GridItem
            ' TextBoxXTaskKey is left editable in both branches; with OK disabled the dialog
            ' cannot return OK from the button.
            If _readOnly Then
                ButtonOK.Enabled = False
                TextBoxTaskname.Enabled = False
                TextBoxDescription.Enabled = False
                DataGridViewXParameter.Enabled = False
                CheckBoxConfirm.Enabled = False
                CheckBoxLog.Enabled = False
            Else
                ButtonOK.Enabled = True
                TextBoxTaskname.Enabled = True
                TextBoxDescription.Enabled = True
                DataGridViewXParameter.Enabled = True
                CheckBoxConfirm.Enabled = True
                CheckBoxLog.Enabled = True
            End If
            For Each _item In pic
                _row = DataGridViewXParameter.Rows.Add()

                ' Name, type and default come from the item and stay read-only; only the binding
                ' column is editable.
                DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows.Item(_row).Cells(0).Value = _item.sParameter

                DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(1), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows.Item(_row).Cells(1).Value = _item.sType

                DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(2), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows.Item(_row).Cells(2).Value = _item.sDefault

                ' The blank entry at index 0 lets a parameter stay unbound, and it is why custom
                ' values are later inserted at index 1.
                DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Items.Add("")
                If Not gic Is Nothing Then
                    _assigned = False
                    For Each _property In gic
                        ' VarType gives a VariantType whose name is compared by prefix, e.g. an
                        ' Integer value gives "integer", which a type of "int" or "integer"
                        ' matches; an empty type accepts every item.
                        If (CType(VarType(_property.Value), VariantType).ToString.ToLower.StartsWith(_item.sType.ToLower)) Or _item.sType.ToLower = "" Then
                            DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Items.Add("[" + _property.Label + "]")
                            ' The match ignores case, and the stored binding is then rewritten
                            ' with the label's exact casing so it equals an item in the combo
                            ' list, which the cell value must do; this changes the caller's item.
                            If _item.sProperty.ToLower = "[" + _property.Label.ToLower + "]" Then
                                _assigned = True
                                _item.sProperty = "[" + _property.Label + "]"
                            End If
                        End If
                    Next
                    If _assigned Then
                        DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Value = _item.sProperty
                    Else
                        ' A saved binding that matches no offered item is kept as its own entry
                        ' right after the blank, so the existing value is not lost.
                        If _item.sProperty <> "" Then
                            DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Items.Insert(1, _item.sProperty)
                            DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Value = _item.sProperty
                        Else
                            DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Value = ""
                        End If
                    End If
                Else
                    If _item.sProperty <> "" Then
                        DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Items.Insert(1, _item.sProperty)
                        DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Value = _item.sProperty
                    Else
                        DirectCast(DataGridViewXParameter.Rows.Item(_row).Cells(3), DataGridViewComboBoxCell).Value = ""
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception here stops filling the remaining rows; it is only logged, and the
            ' dialog still opens.
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Each row becomes name|X|type|X|default|X|binding|Z|, e.g. ("a","String","1", no binding)
    ''' gives "a|X|String|X|1|X||Z|"; an empty grid gives "". A row whose first three cells hold
    ''' Nothing throws, is logged and is left out.
    ''' </summary>
    Friend ReadOnly Property Parameter() As String
        Get
            Dim _i As Integer
            Dim _row As DataGridViewRow
            Dim _type As String
            ' The result is built in the _parameter field, so each read rebuilds it from scratch.
            _parameter = ""
            For _i = 0 To DataGridViewXParameter.Rows.Count - 1
                Try
                    _row = DataGridViewXParameter.Rows.Item(_i)
                    _type = ""
                    If _row.Cells(3).Value Is Nothing Then
                        _type = ""
                    Else
                        _type = _row.Cells(3).Value.ToString
                    End If
                    _parameter = _parameter + _row.Cells(0).Value.ToString + "|X|" + _row.Cells(1).Value.ToString + "|X|" + _row.Cells(2).Value.ToString + "|X|" + _type + "|Z|"
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            Next _i
            Return _parameter
        End Get
    End Property
    ''' <summary>
    ''' There is no getter, so script edits made in the box are not read back through this property.
    ''' </summary>
    Friend WriteOnly Property Script() As String
        Set(ByVal Value As String)
            RichTextBox1.Text = Value
        End Set
    End Property
    Private _parameter As String
    Private _fullpath As String = ""
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If TextBoxTaskname.Text.Trim = "" Then
            MessageBoxEx.Show("Name field can't be blank.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The result stays None so the dialog stays open.
            Me.DialogResult = DialogResult.None
        Else
            ' Setting the result closes the modal dialog and returns OK to the caller.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Switches the combo editor to DropDown so the user can type a value not in the list;
    ''' CellValidating then adds that value to the list.
    ''' </summary>
    Private Sub DataGridViewXParameter_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewXParameter.EditingControlShowing
        Try
            Dim dgvcboEdit As DataGridViewComboBoxEditingControl = TryCast(e.Control, DataGridViewComboBoxEditingControl)
            If Not (dgvcboEdit Is Nothing) Then
                If Not dgvcboEdit.DropDownStyle = ComboBoxStyle.DropDown Then
                    dgvcboEdit.DropDownStyle = ComboBoxStyle.DropDown
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    Private Sub DataGridViewXParameter_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridViewXParameter.CellValidating
        Try
            ' Works on the current cell rather than the cell named in e; only combo cells are
            ' handled.
            Dim CBO As DataGridViewComboBoxCell = TryCast(DataGridViewXParameter.CurrentCell, DataGridViewComboBoxCell)
            If CBO IsNot Nothing Then
                ' A typed value is inserted at index 1, after the blank, before the edit is
                ' committed, so the committed value is already in the list and does not raise a
                ' data error.
                If Not CBO.Items.Contains(e.FormattedValue) Then
                    CBO.Items.Insert(1, e.FormattedValue)
                    If DataGridViewXParameter.IsCurrentCellDirty Then
                        DataGridViewXParameter.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                    CBO.Value = CBO.Items(1)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    Friend Property fullpath() As String
        Get
            ' A path containing "#" is cut at its last backslash, e.g. "C:\tasks\job#2" gives
            ' "C:\tasks"; other paths are returned as stored.
            If _fullpath.Contains("#") Then
                Return _fullpath.Substring(0, _fullpath.LastIndexOf("\"))
            Else
                Return _fullpath
            End If
        End Get
        Set(ByVal value As String) 'Set it
            ' Stored trimmed; passing Nothing throws here.
            _fullpath = value.Trim
        End Set
    End Property
    ''' <summary>
    ''' Optimized double buffering is turned on after the designer controls are built, which reduces
    ''' flicker when the form is redrawn.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
    End Sub
End Class
