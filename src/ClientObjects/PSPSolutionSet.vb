' Wraps the currently open solution set for scripts. Its metadata properties each read the
' TreeEntry stored in the Tag of GlobalVars._CurrentSolutionSet.TreeView1, and its methods forward
' to that same solution set object. A PSPSolutionSetEntry is created in the constructor and handed
' out through CurrentEntry. EmbedAllScripts marshals its call onto the main form's thread with
' Invoke, while Save and SaveAs call the solution set directly.
Imports System.ComponentModel
Imports System.IO
Imports PSP.ClientTree
Imports PSP.Components.CodeExpansion.Database
Imports PSP.ClientObjects
Imports System.Security
Imports System.Security.Cryptography
Imports System.Management.Automation

Namespace ClientObjects

    Friend Class PSPSolutionSet


        ''' <summary>
        ''' Set by this class's constructor. The entry object reads whichever node
        ''' GlobalVars._CurrentEntry points at, so it needs no replacing when the selection changes.
        ''' </summary>
        <Description("Contains properties and methods for managing the current Solution Set entries.")> _
        Friend CurSolutionSetEntry As PSPSolutionSetEntry
        <Description("Gets an object that contains the properties and methods for managing the current Solution Set entry.")> _
Public ReadOnly Property CurrentEntry() As PSPSolutionSetEntry
            Get
                Return CurSolutionSetEntry
            End Get
        End Property
        <Description("Gets a property that represents the name of the current Solution Set.")> _
Public ReadOnly Property Name() As String
            Get
                ' Each getter casts the tree view's Tag to TreeEntry on every call, so values
                ' follow whichever solution set is current at that moment.
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Name
            End Get
        End Property
        <Description("Gets or sets a property that represents the description of the current Solution Set.")> _
Public Property Description() As String
            Get
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Description
            End Get
            Set(ByVal value As String)
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                t.Description = value
                ' The setters change the field and then assign the object back to Tag. If
                ' TreeEntry is a structure, the cast yields a copy, and this write-back is what
                ' keeps the change.
                GlobalVars._CurrentSolutionSet.TreeView1.Tag = t
            End Set
        End Property
        <Description("Gets or sets a property that represents the tags of the current Solution Set.")> _
Public Property Tags() As String
            Get
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Tags
            End Get
            Set(ByVal value As String)
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                t.Tags = value
                GlobalVars._CurrentSolutionSet.TreeView1.Tag = t
            End Set
        End Property
        <Description("Gets a property that represents the version of the current Solution Set.")> _
Public ReadOnly Property Version() As String
            Get
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Version
            End Get
        End Property
        <Description("Gets a property that represents the creation date of the current Solution Set.")> _
Public ReadOnly Property Created() As Date
            Get
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Created
            End Get
        End Property
        <Description("Gets a property that represents the modification date of the current Solution Set.")> _
Public ReadOnly Property Modified() As Date
            Get
                Dim t As TreeEntry = CType(GlobalVars._CurrentSolutionSet.TreeView1.Tag, TreeEntry)
                Return t.Modified
            End Get
        End Property
#Region "Solution Set Methods"
        <Description("Save the selected Solution Set.")> _
Public Sub Save()
            GlobalVars._CurrentSolutionSet.Save()
        End Sub
        <Description("Save the selected Solution Set as another file.")> _
        Public Sub SaveAs(ByVal path As String)
            ' Refuses to overwrite: an existing file at path throws before SaveAPI is called, so
            ' callers must choose a new name.
            If System.IO.File.Exists(path) Then
                Throw New System.Exception("Specified path already exists.")
            End If
            GlobalVars._CurrentSolutionSet.SaveAPI(path)
        End Sub
        <Description("Embed all linked scripts in the selected Solution Set.")> _
        Public Sub EmbedAllScripts(ByVal prompt As Boolean)
            ' Invoke runs Export on the main form's thread with prompt as its only argument and
            ' blocks until Export returns.
            GlobalVars._mainapp.Invoke(New _InvokeCall1(AddressOf GlobalVars._CurrentSolutionSet.Export), prompt)
        End Sub

#End Region
        Public Delegate Sub _InvokeCall()
        Public Delegate Sub _InvokeCall2(ByVal name As String)
        Public Delegate Sub _SetSelectedEntry(ByVal _TreeView As System.Windows.Forms.TreeView, ByVal nodeFullPath As String)

        ''' <summary>
        ''' Matches Export's signature for the Invoke call in EmbedAllScripts.
        ''' </summary>
        Public Delegate Sub _InvokeCall1(ByVal prompt As Boolean)

        Public Sub New()
            CurSolutionSetEntry = New PSPSolutionSetEntry()
        End Sub
    End Class
End Namespace
