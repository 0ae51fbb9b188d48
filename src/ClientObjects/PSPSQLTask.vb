' Exposes fields of the task currently selected in the SQL plugin's task grid, reading each value
' fresh on every get instead of caching it. Every getter takes the first entry of
' _CurrentSQLPlugin.DataGridViewXTask.SelectedRows, uses its Index to fetch the grid row, and
' returns one field of the SQLTaskItem stored in that row's Tag. Values therefore follow the grid
' selection as soon as it changes, and every getter needs at least one row to be selected.
Imports System.Management.Automation
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports PSP.Utility

Namespace ClientObjects
	''' <summary>
	''' Declares no fields here; every value comes from the grid's selection at the moment it is
	''' read, so two successive reads can describe different tasks.
	''' </summary>
	Friend Class PSPSQLTask
		<Description("Gets or sets a property that represents the full path of the current Plugin entry task.")> _
		Public Property FullPath() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				' SelectedRows(0) fails when no row is selected; with several rows selected only
				' the first entry of the collection is used, which need not be the topmost row.
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				' The untyped Tag is converted implicitly, so it must hold a SQLTaskItem: any
				' other object fails the conversion, and a Nothing tag fails at the property
				' access below.
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' The stored path is returned as is, with no joining or validation here.
				Return obj.FullPath
			End Get
			Set(ByVal value As String)

			End Set
		End Property

		<Description("Gets or sets a property that represents the name of the current Plugin entry task.")> _
		Public Property Name() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' Name maps to the item's Display value, not to a field called Name.
				Return obj.Display
			End Get
			Set(ByVal value As String)

			End Set
		End Property

		<Description("Gets or sets a property that represents the description of the current Plugin entry task.")> _
		Public Property Description() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				Return obj.Description
			End Get
			Set(ByVal value As String)

			End Set
		End Property

		<Description("Gets or sets a property that represents whether or not to confirm execution of the current Plugin entry task.")> _
		Public Property IsConfirm() As Boolean
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' IsConfirm reports the item's Confirm flag under the same selection rules as
				' FullPath.
				Return obj.Confirm
			End Get
			Set(ByVal value As Boolean)

			End Set
		End Property

		<Description("Gets or sets a property that represents whether or not to queue output of the current Plugin entry task when it is executed.")> _
		Public Property IsQueueLog() As Boolean
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' IsQueueLog reports the item's Log flag.
				Return obj.Log
			End Get
			Set(ByVal value As Boolean)

			End Set
		End Property

		<Description("Gets or sets a property that represents the associated foler GUID of the current Plugin entry task.")> _
		Public Property FolderId() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' FolderId reports FolderGUID, returned through this String property.
				Return obj.FolderGUID
			End Get
			Set(ByVal value As String)

			End Set
		End Property

		<Description("Gets a property that represents the script of the current Plugin entry task.")> _
		Public ReadOnly Property Script() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				Return obj.Script
			End Get
		End Property

		<Description("Gets a property that represents the GIUD of the current Plugin entry task.")> _
		Public ReadOnly Property Id() As String
			Get
				Dim obj As SQLTaskItem
				Dim x As Integer
				Dim RowColl As DataGridViewSelectedRowCollection = _CurrentSQLPlugin.DataGridViewXTask.SelectedRows
				x = RowColl(0).Index
				obj = _CurrentSQLPlugin.DataGridViewXTask.Rows(x).Tag
				' Id is read fresh on each call, so it identifies whichever task is selected at
				' that moment.
				Return obj.GUID
			End Get
		End Property

		<Description("Set binding of a parameter in the task associated with current folder in the selected Plugin.")> _
		Public Sub SetBinding(ByVal ParamName As String, ByVal Value As String)

		End Sub
	End Class
End Namespace
