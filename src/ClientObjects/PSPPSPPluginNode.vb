Imports System.ComponentModel

Namespace ClientObjects
    ''' <summary>
    ''' Script-facing view of the remote setup held in the Tag of GlobalVars._CurrentRemoteRow. No
    ''' state is kept here. Each property reads the row that is current at the moment of the call,
    ''' so the object follows whatever row is selected. If no row is current, every member throws a
    ''' NullReferenceException.
    ''' </summary>
    Friend Class PSPRemotingConfiguration

#Region "Properties"
        'Description:	Gets a property that represents the name of the Remoting Configuration.
        <Description("Gets a property that represents the name of the Remoting Configuration.")> _
        Public ReadOnly Property Name() As String
            Get
                ' The name is read-only; this class offers no way to rename a setup.
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.SetupName
            End Get
        End Property

        'Description:	Gets or sets a property that represents the computers of the Remoting Configuration.
        <Description("Gets or sets a property that represents the computers of the Remoting Configuration.")> _
        Public Property Computers() As String
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.Computers
            End Get
            Set(ByVal _value As String)
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.Computers = _value
                ' The entry is assigned back to the row's Tag after it is changed. This way the
                ' change reaches the row whether ClassRemoteEntry is a reference type or a value
                ' type. Every setter in this class keeps this read, modify, write-back order.
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the user name of the Remoting Configuration.
        <Description("Gets or sets a property that represents the user name of the Remoting Configuration.")> _
        Public Property UserName() As String
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.Username
            End Get
            Set(ByVal _value As String)
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.Username = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Sets a property that represents the password of the Remoting Configuration.
        <Description("Sets a property that represents the password of the Remoting Configuration.")> _
        Public WriteOnly Property Password() As String
            Set(ByVal _value As String)
                ' Password has no getter, so scripts can replace the stored password but cannot
                ' read it back.
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.Password = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the authentication type of the Remoting Configuration.
        <Description("Gets or sets a property that represents the authentication type of the Remoting Configuration.")> _
        Public Property Authentication() As String
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Dim _tc As String = "default"
                ' Codes outside "0" to "6" fall through the Select and are reported as "default",
                ' since _tc starts with that value.
                Select Case entry.Authentication
                    Case "0" : _tc = "default"
                    Case "1" : _tc = "basic"
                    Case "2" : _tc = "credssp"
                    Case "3" : _tc = "digest"
                    Case "4" : _tc = "kerberos"
                    Case "5" : _tc = "negotiate"
                    Case "6" : _tc = "negotiatewithimplicitcredential"
                End Select
                Return _tc
            End Get
            Set(ByVal _value As String)
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Dim _tc As String = "0"
                ' Matching is case-insensitive because the input is lowered first. For example,
                ' "Kerberos" is stored as "4" and reads back as "kerberos".
                Select Case _value.ToLower
                    Case "default" : _tc = "0"
                    Case "basic" : _tc = "1"
                    Case "credssp" : _tc = "2"
                    Case "digest" : _tc = "3"
                    Case "kerberos" : _tc = "4"
                    Case "negotiate" : _tc = "5"
                    Case "negotiatewithimplicitcredential" : _tc = "6"
                    Case Else
                        ' The throw happens before the entry is fetched or written, so an unknown
                        ' name leaves the stored code unchanged.
                        Throw New System.Exception("Invalid setting. Specify a valid Authentication type.")
                End Select
                entry.Authentication = _tc
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the port of the Remoting Configuration.
        <Description("Gets or sets a property that represents the port of the Remoting Configuration.")> _
        Public Property Port() As String
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.Port
            End Get
            Set(ByVal _value As String)
                ' An empty string skips validation and is stored as is, so a script can clear the
                ' port by assigning "". Any other text must parse as an Integer before the range
                ' test; Integer.TryParse allows surrounding spaces and a leading sign, so " 80"
                ' passes and is stored with its spaces.
                If _value <> "" Then
                    Dim _port As Integer = 0
                    If Not Integer.TryParse(_value, _port) Then
                        Throw New System.Exception("Invalid setting. Specify a Port between 0 and 65535.")
                    End If
                    ' Both bounds are inclusive: "0" and "65535" are accepted, while "-1" and
                    ' "70000" throw. The value is stored as the caller's text, not as the parsed
                    ' number.
                    If _value < 0 Or _value > 65535 Then
                        Throw New System.Exception("Invalid setting. Specify a Port between 0 and 65535.")
                    End If
                End If
                ' Validation runs before the entry is fetched, so a rejected port leaves the
                ' stored value untouched.
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.Port = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the throttle limit of the Remoting Configuration.
        <Description("Gets or sets a property that represents the throttle limit of the Remoting Configuration.")> _
        Public Property ThrottleLimit() As String
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.ThrottleLimit
            End Get
            Set(ByVal _value As String)
                ' As with Port, an empty string bypasses the checks and is stored. Text that does
                ' not fit an Integer, such as "abc" or "3000000000", fails TryParse and throws.
                If _value <> "" Then
                    Dim _limit As Integer = 0
                    If Not Integer.TryParse(_value, _limit) Then
                        Throw New System.Exception("Invalid setting. Specify a ThrottleLimit of 0 or greater.")
                    End If
                    ' Only a lower bound is enforced: "0" and "32" are accepted and "-5" throws.
                    ' There is no upper limit beyond the Integer range.
                    If _value < 0 Then
                        Throw New System.Exception("Invalid setting. Specify a ThrottleLimit of 0 or greater.")
                    End If
                End If
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.ThrottleLimit = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the UseSSL setting of the Remoting Configuration.
        <Description("Gets or sets a property that represents the UseSSL setting of the Remoting Configuration.")> _
        Public Property UseSSL() As Boolean
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.UseSSL
            End Get
            Set(ByVal _value As Boolean)
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.UseSSL = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

        'Description:	Gets or sets a property that represents the hide computer name setting of the Remoting Configuration.
        <Description("Gets or sets a property that represents the hide computer name setting of the Remoting Configuration.")> _
        Public Property HideComputerName() As Boolean
            Get
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                Return entry.Hidecomputername
            End Get
            Set(ByVal _value As Boolean)
                Dim entry As ClassRemoteEntry = CType(GlobalVars._CurrentRemoteRow.Tag, ClassRemoteEntry)
                entry.Hidecomputername = _value
                GlobalVars._CurrentRemoteRow.Tag = entry
            End Set
        End Property

#End Region
    End Class

    ''' <summary>
    ''' Entry point for plugin scripting. CurrentPlugin always returns the same PSPPlugin instance,
    ''' which reads live state from GlobalVars rather than holding its own.
    ''' </summary>
    Friend Class PSPPluginCollection

        Delegate Sub _InvokeCall(ByVal name As String)
        Delegate Sub _Remove(ByVal name As String)
        Delegate Sub _AddPane(ByVal path As String, ByVal title As String, ByVal description As String)

        <Description("Contains properties and methods for managing PowerShell Plus System Explorer Plugins.")> _
        Friend CurPlugin As PSPPlugin = New PSPPlugin()

        'Description:	Gets an object that contains properties and methods for managing the current Plugin.
        <Description("Gets an object that contains properties and methods for managing the current Plugin.")> _
        Public ReadOnly Property CurrentPlugin() As PSPPlugin
            Get
                Return CurPlugin
            End Get
        End Property

        'Description:	Add an existing Plugin.
        <Description("Add an existing Plugin.")> _
        Public Sub AddExisting(ByVal path As String)
            Dim _mainapp As PSPlusApp = GlobalVars._mainapp
            Dim _X As New _AddPane(AddressOf _mainapp.SystemExplorer.LoadNewPaneAPI)
            ' Loading the pane goes through _mainapp.Invoke, so it runs on the thread that owns
            ' the main window rather than on the script's thread, and the call waits for it to
            ' finish. For "Plugins\Disk.xml" the title is "Disk" and the description is "Disk", a
            ' line break, then the full path.
            _mainapp.Invoke(_X, path, System.IO.Path.GetFileNameWithoutExtension(path), System.IO.Path.GetFileNameWithoutExtension(path) & vbCrLf & path)
        End Sub

    End Class

    ''' <summary>
    ''' Read-only view of the plugin stored in the Tag of GlobalVars._CurrentPlugin.AdvTreeObject.
    ''' CurNode and CurTask are created once and reused; they also read global state on each access.
    ''' </summary>
    Friend Class PSPPlugin

        Delegate Sub _InvokeCall()
        Delegate Sub _InvokeCall1(ByVal prompt As Boolean)
        Delegate Sub _InvokeCall2(ByVal name As String)
        Delegate Sub _GetRemoveTask(ByVal _guid As String)
        Delegate Function _ListTask(ByVal _folderGuid As String) As SystemTaskItem()
        Delegate Function _InvokeCallAddNode(ByVal nodeinfo As SystemNodeProperties, ByVal parentpath As String) As String
        Delegate Function _InvokeCallAddTask(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String
        Delegate Sub _SetProperty(ByVal ptype As String, ByVal value As String)

        ''' <summary>
        ''' Created once with the plugin object and returned by CurrentNode on every call, so
        ''' scripts can keep a reference to it.
        ''' </summary>
        Friend CurNode As PSPPluginNode = New PSPPluginNode()
        Friend CurTask As PSPTask = New PSPTask()

        Public Sub New()
        End Sub
        'Description:	Gets an object that contains the properties and methods for managing the current Solution Set entry.
        <Description("Gets an object that contains the properties and methods for managing the current Solution Set entry.")> _
        Public ReadOnly Property CurrentNode() As PSPPluginNode
            Get
                Return CurNode
            End Get
        End Property

        'Description:	Gets an object that contains the properties and methods for managing the current Solution Set entry.
        <Description("Gets an object that contains the properties and methods for managing the current Solution Set entry.")> _
        Public ReadOnly Property CurrentTask() As PSPTask
            Get
                Return CurTask
            End Get
        End Property

        'Description:	Gets and sets a property that represents the author of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the author of the current System Explorer plugin.")> _
        Public ReadOnly Property Author() As String
            Get
                ' There is no null check here. If no plugin is current, or its tree Tag is not a
                ' SystemExplorerProperties, this throws. The same applies to every property of
                ' this class.
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.Author
            End Get
        End Property

        'Description:	Gets and sets a property that represents the description of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the description of the current System Explorer plugin.")> _
        Public ReadOnly Property Description() As String
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.Description
            End Get
        End Property

        'Description:	Gets and sets a property that represents the startup script of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the startup script of the current System Explorer plugin.")> _
        Public ReadOnly Property StartupScript() As String
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.StartupScript
            End Get
        End Property

        'Description:	Gets a property that represents the creation date of the current System Explorer plugin.
        <Description("Gets a property that represents the creation date of the current System Explorer plugin.")> _
        Public ReadOnly Property Created() As DateTime
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.Created
            End Get
        End Property

        'Description:	Gets a property that represents the unique identifier of the current System Explorer plugin.
        <Description("Gets a property that represents the unique identifier of the current System Explorer plugin.")> _
        Public ReadOnly Property Id() As String
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.GUID
            End Get
        End Property

        'Description:	Gets a property that represents the modification date of the current System Explorer plugin.
        <Description("Gets a property that represents the modification date of the current System Explorer plugin.")> _
        Public ReadOnly Property Modified() As DateTime
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.Modified
            End Get
        End Property

        'Description:	Gets a property that represents the version of the current System Explorer plugin.
        <Description("Gets a property that represents the version of the current System Explorer plugin.")> _
        Public ReadOnly Property Version() As String
            Get
                Dim _syprop As SystemExplorerProperties = CType(GlobalVars._CurrentPlugin.AdvTreeObject.Tag, SystemExplorerProperties)
                Return _syprop.Version
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps the node in GlobalVars._CurrentPluginNode. Getters guard against a missing node;
    ''' setters do not, so assigning with no current node throws.
    ''' </summary>
    Friend Class PSPPluginNode
        Delegate Sub _InvokeCall()
        Delegate Sub _InvokeCall2(ByVal name As String)

        Public Sub New()
        End Sub
        'Description:	Gets and sets a property that represents the description of the current Plugin entry.
        <Description("Gets and sets a property that represents the description of the current Plugin entry.")> _
        Public Property Description() As String
            Get
                ' When no node is current, a message string is returned instead of an exception.
                ' Scripts therefore receive text they cannot tell apart from a real description
                ' with the same wording.
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return "CurrentPluginEntry is not set."
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Description
            End Get
            Set(ByVal _value As String)
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry.Description = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

        'Description:	Gets a property that represents the unique identifier of the current Plugin entry.
        <Description("Gets a property that represents the unique identifier of the current Plugin entry.")> _
        Public ReadOnly Property Id() As String
            Get
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return "CurrentPluginEntry is not set."
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Key
            End Get
        End Property

        'Description:	Gets and sets a property that represents the image of the current Plugin entry.
        <Description("Gets and sets a property that represents the image of the current Plugin entry.")> _
        Public Property Image() As Image
            Get
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return Nothing
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Image
            End Get
            Set(ByVal _value As Image)
                ' Unlike the getter, the setter has no null check, so it needs a current node.
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry.Image = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

        'Description:	Gets and sets a property that represents the name of the current Plugin entry.
        <Description("Gets and sets a property that represents the name of the current Plugin entry.")> _
        Public Property Name() As String
            Get
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return Nothing
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Name
            End Get
            Set(ByVal _value As String)
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry.Name = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

        'Description:	Gets and sets a property that represents the default property name to use for the current System Explorer tree entry.
        <Description("Gets and sets a property that represents the default property name to use for the current System Explorer tree entry.")> _
        Public Property [Property]() As String
            Get
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return "CurrentPluginEntry is not set."
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Property
            End Get
            Set(ByVal _value As String)
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry.Property = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

        'Description:	Gets and sets a property that represents the script of the current System Explorer tree entry.
        <Description("Gets and sets a property that represents the script of the current System Explorer tree entry.")> _
        Public Property Script() As String
            Get
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return "CurrentPluginEntry is not set."
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry.Script
            End Get
            Set(ByVal _value As String)
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry.Script = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

        'Description:	Gets and sets a property that represents the script of the current System Explorer tree entry.
        <Description("Gets and sets a property that represents the script of the current System Explorer tree entry.")> _
        Public Property [Object]() As Object
            Get
                ' With no current node, this returns a message String rather than Nothing. A
                ' caller testing the result for Nothing will not detect the missing node.
                If GlobalVars._CurrentPluginNode Is Nothing Then
                    Return "CurrentPluginNode is not set."
                End If
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                Return entry._object
            End Get
            Set(ByVal _value As Object)
                Dim entry As SystemNodeProperties = CType(GlobalVars._CurrentPluginNode.Tag, SystemNodeProperties)
                entry._object = _value
                GlobalVars._CurrentPluginNode.Tag = entry
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Reads the task shown in the first selected row of the current plugin's task grid. Nothing is
    ''' cached, so each property reflects the selection at the moment it is read.
    ''' </summary>
    Friend Class PSPTask

        Public Sub New()
        End Sub
        'Description:	Gets or sets a property that represents the description of the current Plugin entry task.
        <Description("Gets or sets a property that represents the description of the current Plugin entry task.")> _
        Public Property Description() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                ' Only the first entry of SelectedRows is used. With no row selected, Item(0)
                ' throws ArgumentOutOfRangeException. Each property of this class repeats this
                ' lookup.
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Description
            End Get
            Set(ByVal _value As String)
            End Set
        End Property

        'Description:	Gets or sets a property that represents the associated foler GUID of the current Plugin entry task.
        <Description("Gets or sets a property that represents the associated foler GUID of the current Plugin entry task.")> _
        Public Property FolderId() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.FolderGUID
            End Get
            Set(ByVal _value As String)
            End Set
        End Property

        'Description:	Gets or sets a property that represents the full path of the current Plugin entry task.
        <Description("Gets or sets a property that represents the full path of the current Plugin entry task.")> _
        Public Property FullPath() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Fullpath
            End Get
            Set(ByVal _value As String)
            End Set
        End Property

        'Description:	Gets a property that represents the GIUD of the current Plugin entry task.
        <Description("Gets a property that represents the GIUD of the current Plugin entry task.")> _
        Public ReadOnly Property Id() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.GUID
            End Get
        End Property

        'Description:	Gets or sets a property that represents whether or not to confirm execution of the current Plugin entry task.
        <Description("Gets or sets a property that represents whether or not to confirm execution of the current Plugin entry task.")> _
        Public Property IsConfirm() As Boolean
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Confirm
            End Get
            Set(ByVal _value As Boolean)
            End Set
        End Property

        'Description:	Gets or sets a property that represents whether or not to queue output of the current Plugin entry task when it is executed.
        <Description("Gets or sets a property that represents whether or not to queue output of the current Plugin entry task when it is executed.")> _
        Public Property IsQueueLog() As Boolean
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Log
            End Get
            Set(ByVal _value As Boolean)
            End Set
        End Property

        'Description:	Gets or sets a property that represents the name of the current Plugin entry task.
        <Description("Gets or sets a property that represents the name of the current Plugin entry task.")> _
        Public Property Name() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Display
            End Get
            Set(ByVal _value As String)
            End Set
        End Property

        'Description:	Gets a property that represents the script of the current Plugin entry task.
        <Description("Gets a property that represents the script of the current Plugin entry task.")> _
        Public ReadOnly Property Script() As String
            Get
                Dim iRow As Integer
                Dim _selrows As DataGridViewSelectedRowCollection = GlobalVars._CurrentPlugin.DataGridViewXTask.SelectedRows
                iRow = _selrows.Item(0).Index
                Dim entry As SystemTaskItem = CType(GlobalVars._CurrentPlugin.DataGridViewXTask.Rows.Item(iRow).Tag, SystemTaskItem)
                Return entry.Script
            End Get
        End Property

        'Description:	Set binding of a parameter in the task associated with current folder in the selected Plugin.
        <Description("Set binding of a parameter in the task associated with current folder in the selected Plugin.")> _
        Public Sub SetBinding(ByVal ParamName As String, ByVal Value As String)
        End Sub

    End Class

    Friend Class PSPSQLResult

        Public Sub New()
        End Sub
        'Description:	Add a folder in the selected Plugin.
        <Description("Add a folder in the selected Plugin.")> _
        Public Function AddResult(ByVal varname As String) As String
            Return Nothing
        End Function


    End Class
    ''' <summary>
    ''' Script view of the current SQL explorer plugin. Getters read the SQLExplorerProperties in
    ''' the plugin tree's Tag. Setters go through setPropertyAPI instead of changing that Tag
    ''' directly.
    ''' </summary>
    Friend Class PSPSQLPlugin

        Delegate Function _InvokeCallAddTask(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String

        Friend CurNode As PSPSQLPluginNode = New PSPSQLPluginNode()
        Friend CurTask As PSPSQLTask = New PSPSQLTask()

        'Description:	Gets an object that contains the properties and methods for managing the current Solution Set entry.
        <Description("Gets an object that contains the properties and methods for managing the current Solution Set entry.")> _
        Public ReadOnly Property CurrentNode() As PSPSQLPluginNode
            Get
                Return CurNode
            End Get
        End Property

        'Description:	Gets an object that contains the properties and methods for managing the current Solution Set entry.
        <Description("Gets an object that contains the properties and methods for managing the current Solution Set entry.")> _
        Public ReadOnly Property CurrentTask() As PSPSQLTask
            Get
                Return CurTask
            End Get
        End Property

        'Description:	Gets and sets a property that represents the author of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the author of the current System Explorer plugin.")> _
        Public Property Author() As String
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.Author
            End Get
            Set(ByVal _value As String)
                ' The property name is passed as a key string, so "Author", "Description" and
                ' "StartupScript" must match the keys setPropertyAPI recognises.
                GlobalVars._CurrentSQLPlugin.setPropertyAPI("Author", _value)
            End Set
        End Property

        'Description:	Gets and sets a property that represents the description of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the description of the current System Explorer plugin.")> _
        Public Property Description() As String
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.Description
            End Get
            Set(ByVal _value As String)
                GlobalVars._CurrentSQLPlugin.setPropertyAPI("Description", _value)
            End Set
        End Property

        'Description:	Gets and sets a property that represents the startup script of the current System Explorer plugin.
        <Description("Gets and sets a property that represents the startup script of the current System Explorer plugin.")> _
        Public Property StartupScript() As String
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.StartupScript
            End Get
            Set(ByVal _value As String)
                GlobalVars._CurrentSQLPlugin.setPropertyAPI("StartupScript", _value)
            End Set
        End Property

        'Description:	Gets a property that represents the creation date of the current System Explorer plugin.
        <Description("Gets a property that represents the creation date of the current System Explorer plugin.")> _
        Public ReadOnly Property Created() As DateTime
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.Created
            End Get
        End Property

        'Description:	Gets a property that represents the unique identifier of the current System Explorer plugin.
        <Description("Gets a property that represents the unique identifier of the current System Explorer plugin.")> _
        Public ReadOnly Property Id() As String
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.GUID
            End Get
        End Property

        'Description:	Gets a property that represents the modification date of the current System Explorer plugin.
        <Description("Gets a property that represents the modification date of the current System Explorer plugin.")> _
        Public ReadOnly Property Modified() As DateTime
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.Modified
            End Get
        End Property

        'Description:	Gets a property that represents the version of the current System Explorer plugin.
        <Description("Gets a property that represents the version of the current System Explorer plugin.")> _
        Public ReadOnly Property Version() As String
            Get
                Dim _syprop As SQLExplorerProperties = CType(GlobalVars._CurrentSQLPlugin.AdvTreeObject.Tag, SQLExplorerProperties)
                Return _syprop.Version
            End Get
        End Property

        'Description:	Add a folder in the selected Plugin.
        <Description("Add a folder in the selected Plugin.")> _
        Public Function AddNode(ByVal Type As String, ByVal DisplayName As String, Optional ByVal key As String = "", Optional ByVal [Object] As Object = Nothing, Optional ByVal script As String = "", Optional ByVal selectimage As String = "", Optional ByVal [Property] As String = "", Optional ByVal Description As String = "", Optional ByVal parentpath As String = "") As String
            ' The node is fully filled in before AddNodeAPI receives it. Optional arguments
            ' default to empty strings and Nothing.
            Dim nodetypeproperties As SQLServerNodeProperties = New SQLServerNodeProperties(Type)
            nodetypeproperties.Name = DisplayName
            Dim description_image As Image
            Try
                ' The image is resolved in this order: an empty value uses the wizard's folder
                ' image, an existing file path is loaded from disk, and anything else is treated
                ' as a key in ImageListSQL.
                If selectimage = "" Then
                    description_image = FormSystemExplorerWizard.PictureBoxFolderImage.Image
                ElseIf FileIO.FileSystem.FileExists(selectimage) Then
                    ' Image.FromFile keeps the file locked for as long as the image is alive, so
                    ' the file cannot be replaced or deleted while the node shows it.
                    description_image = Image.FromFile(selectimage)
                Else
                    ' An ImageList key that is not present yields Nothing rather than an
                    ' exception. In that case the Catch below does not run and the node gets no
                    ' image.
                    description_image = GlobalVars._mainapp.ImageListSQL.Images(selectimage)
                End If
            Catch
                description_image = FormSystemExplorerWizard.PictureBoxFolderImage.Image
            End Try
            nodetypeproperties.Image = description_image
            nodetypeproperties.Key = key
            nodetypeproperties.Description = Description
            nodetypeproperties._script = script
            nodetypeproperties._object = [Object]
            ' The string returned by AddNodeAPI is handed back unchanged. An empty parentpath is
            ' passed through as is.
            Return GlobalVars._CurrentSQLPlugin.AddNodeAPI(nodetypeproperties, parentpath)
        End Function

        'Description:	Email the selected Solution Set entry.
        <Description("Email the selected Solution Set entry.")> _
        Public Function ListTask(Optional ByVal _folderGuid As String = "") As SQLTaskItem()
            ' An empty folder id is passed through unchanged; its meaning is decided by the
            ' plugin's ListTask.
            Return GlobalVars._CurrentSQLPlugin.ListTask(_folderGuid)
        End Function


    End Class
    ''' <summary>
    ''' Node actions act on whichever node the current SQL plugin treats as current. This class
    ''' holds no node of its own.
    ''' </summary>
    Friend Class PSPSQLPluginNode
        Public Sub New()
        End Sub

        'Description:	Collapse current folder in the selected Plugin.
        <Description("Collapse current folder in the selected Plugin.")> _
        Public Sub Collapse()
            GlobalVars._CurrentSQLPlugin.CollapseNode()
        End Sub

        'Description:	Expand current folder in the selected Plugin.
        <Description("Expand current folder in the selected Plugin.")> _
        Public Sub Expand()
            GlobalVars._CurrentSQLPlugin.ExpandNode()
        End Sub

    End Class


End Namespace
