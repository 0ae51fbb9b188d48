' Shows a list of named values in a WinForms PropertyGrid, one row per entry. PSObjectGrid owns a
' single MoreInfo collection and binds it to the grid as SelectedObject. MoreInfo implements
' ICustomTypeDescriptor, so the grid asks it for properties and gets one MyPropertyDescriptor per
' list position instead of MoreInfo's own members. Entries are KeyValuePair objects: simple values
' are stored as they are, while other objects are wrapped through PSObject.AsPSObject in a
' PSObjectContainer and a MyTypeDescriptor. Adding or removing entries does not redraw the grid,
' so callers follow those calls with UpdateView.
Imports System.ComponentModel
Imports System.Management.Automation
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Management.Automation.Host
Imports System.Collections.ObjectModel

Public Class PSObjectGrid
    Public Event onItemDblClick(ByVal item As GridItem)
    Public Event onMouseItemDown(ByVal item As GridItem)

    Private _label As String = ""
    Private _c As Control = Nothing

    ''' <summary>
    ''' The only collection this control shows; the add, remove, find and count methods all go
    ''' through it, and UpdateView rebinds it to the grid.
    ''' </summary>
    Private _objColl As New MoreInfo()

    ''' <summary>
    ''' Backed by Globals rather than by a field of this control, so changing it on one grid changes
    ''' it for every grid that reads Globals.
    ''' </summary>
    Friend Property ShowPSBase() As Boolean
        Get
            Return Globals._showPSBase
        End Get
        Set(value As Boolean)
            Globals._showPSBase = value
        End Set
    End Property

    Friend Property ShowSyncRoot() As Boolean
        Get
            Return Globals._showSyncRoot
        End Get
        Set(value As Boolean)
            Globals._showSyncRoot = value
        End Set
    End Property


    ''' <summary>
    ''' Number of rows in the collection; each AddKeyValuePair call adds exactly one row, so after
    ''' adds alone this equals the number of pairs added.
    ''' </summary>
    Public Overloads Function Count() As Integer
        Return _objColl.ItemCount()
    End Function

    ''' <summary>
    ''' Returns the stored copy of the first entry whose Name matches, not the object passed to
    ''' AddKeyValuePair, or Nothing when the name is empty or absent.
    ''' </summary>
    Public Function FindKeyValuePair(name As String) As KeyValuePair
        Return _objColl.FindKeyValuePair(name)
    End Function

    ''' <summary>
    ''' Removes at most one entry, the first with that name; the grid keeps showing it until
    ''' UpdateView runs.
    ''' </summary>
    Public Sub RemoveKeyValuePair(name As String)
        _objColl.RemoveKeyValuePair(name)
    End Sub

    ''' <summary>
    ''' index is a zero-based list position; for an index out of range the indexer gives Nothing,
    ''' and reading Name on it raises NullReferenceException.
    ''' </summary>
    Public Function GetKeyValuePairName(ByVal index As Integer) As String
        Return _objColl(index).Name
    End Function

    ''' <summary>
    ''' The pair is copied, with non-simple values wrapped, so later changes to item.Value do not
    ''' reach the grid; call UpdateView to show the new row.
    ''' </summary>
    Public Sub AddKeyValuePair(ByVal item As KeyValuePair)
        _objColl.AddKeyValuePair(item)
    End Sub

    ''' <summary>
    ''' Unlike the add and remove methods, this redraws at once and leaves an empty grid.
    ''' </summary>
    Public Sub ClearAll()
        _objColl.Clear()
        UpdateView()
    End Sub

    Public Sub UpdateView()
        ' Reassigning SelectedObject, and Refresh when it is the same object, makes the grid query
        ' GetProperties again and rebuild its rows from the collection as it is now.
        PropertyGrid1.SelectedObject = _objColl
        PropertyGrid1.Refresh()
    End Sub

    Public Function GetGrid() As PropertyGrid
        Return PropertyGrid1
    End Function

    ''' <summary>
    ''' Reads True only for CategorizedAlphabetical, so a sort set elsewhere, such as plain
    ''' Categorized, reads as False.
    ''' </summary>
    Public Property ShowCategories() As Boolean
        Get
            Return (PropertyGrid1.PropertySort = PropertySort.CategorizedAlphabetical)
        End Get
        Set(ByVal value As Boolean)
            ' Turning categories on also collapses every group, so only the category headers show
            ' until the user expands one.
            If value Then
                PropertyGrid1.PropertySort = PropertySort.CategorizedAlphabetical
                PropertyGrid1.CollapseAllGridItems()
                PropertyGrid1.Refresh()
            Else
                PropertyGrid1.PropertySort = PropertySort.Alphabetical
            End If
        End Set
    End Property

    ''' <summary>
    ''' e.X is compared with fixed codes rather than used as a position: 1 raises onItemDblClick and
    ''' 3 raises onMouseItemDown, each with the selected GridItem, while 2 and any other value do
    ''' nothing. Nothing is raised when no item is selected.
    ''' </summary>
    Private Sub MyMouseDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim labelstring As String
        Dim gItem As GridItem
        If e.X = 1 Then
            If Not (PropertyGrid1.SelectedGridItem Is Nothing) Then
                gItem = PropertyGrid1.SelectedGridItem
                labelstring = gItem.Label
                RaiseEvent onItemDblClick(gItem)
            End If
        ElseIf e.X = 2 Then
        ElseIf e.X = 3 Then
            If Not (PropertyGrid1.SelectedGridItem Is Nothing) Then
                gItem = PropertyGrid1.SelectedGridItem
                labelstring = gItem.Label
                RaiseEvent onMouseItemDown(gItem)
            End If
        End If
    End Sub

    Private Sub PSObjectGrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only the first inner PropertyGridView gets the filter (Mono's has no Text and sits inside
        ' the grid's border control). Application.AddMessageFilter sees messages for the whole
        ' thread, not just this control.
        For Each c As Control In PropertyGrid1.Controls.Cast(Of Control).SelectMany(Function(p) {p}.Concat(p.Controls.Cast(Of Control)))
            If c.GetType().Name = "PropertyGridView" Then
                ' The filter is given this handler, which is the only way MyMouseDownHandler gets
                ' called.
                Application.AddMessageFilter(New MessageFilter(c, AddressOf MyMouseDownHandler))
                Exit Sub
            End If
        Next c
    End Sub

    Private Sub PropertyGrid1_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles PropertyGrid1.SelectedGridItemChanged

    End Sub
End Class

''' <summary>
''' Name, category and description are fixed at construction, and only Value can be replaced later;
''' the three-argument constructor leaves Description empty.
''' </summary>
Public Class KeyValuePair
    Private _name As String = ""
    Private _object As Object = Nothing
    Private _category As String = ""
    Private _description As String = ""
    Public Sub New(ByVal name As String, ByVal value As Object, ByVal category As String)
        _name = name
        _object = value
        _category = category
    End Sub
    Public Sub New(ByVal name As String, ByVal value As Object, ByVal category As String, ByVal description As String)
        _name = name
        _object = value
        _category = category
        _description = description
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Category As String
        Get
            Return _category
        End Get
    End Property

    Public Property Value() As Object
        Get
            Return _object
        End Get
        Set(ByVal Value As Object)
            _object = Value
        End Set
    End Property
End Class

''' <summary>
''' Holds KeyValuePair rows and describes itself to a PropertyGrid, so each row appears as a
''' property named after its pair. The parameterless constructor starts empty, and the other two
''' build rows from an existing sequence.
''' </summary>
Friend Class MoreInfo
    Inherits CollectionBase
    Implements ICustomTypeDescriptor


    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Decides whether a value is kept as it is: only Int16, Int32, Int64, Guid, Boolean, String
    ''' and Double pass, so a Single, Decimal or DateTime, for example, is wrapped like any class
    ''' instance.
    ''' </summary>
    Private Function useRealType(ByVal obj As Object) As Boolean
        If TypeOf obj Is Int16 Then Return True

        If TypeOf obj Is Int32 Then Return True

        If TypeOf obj Is Int64 Then Return True

        If TypeOf obj Is Guid Then Return True

        If TypeOf obj Is Boolean Then Return True

        If TypeOf obj Is String Then Return True

        If TypeOf obj Is Double Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Pairs found in obj go through AddKeyValuePair; every other item is counted in i, and only
    ''' the first ten become rows, named name[0] to name[9]. The eleventh adds one Note row, and
    ''' later items are skipped. For 25 integers under the name x, the rows are x[0] to x[9] plus a
    ''' note reading Elements 11 to 25 not shown. obj must be enumerable, or the cast throws.
    ''' </summary>
    Friend Sub New(ByVal obj As Object, ByVal name As String)
        Dim i As Integer = 0

        If Not obj Is Nothing Then
            For Each itm As Object In CType(obj, IEnumerable)
                Dim obItm As KeyValuePair = TryCast(itm, KeyValuePair)
                If Not obItm Is Nothing Then
                    AddKeyValuePair(obItm)
                Else
                    i += 1
                    If i < 11 Then
                        If (useRealType(itm)) Then
                            List.Add(New KeyValuePair(name & "[" & i - 1 & "]", itm, ""))
                        Else
                            List.Add(New KeyValuePair(name & "[" & i - 1 & "]", New MyTypeDescriptor(New PSObjectContainer([PSObject].AsPSObject(itm))), ""))
                        End If
                    Else
                        If i = 11 Then
                            Try
                                ' obj.Count is resolved late-bound at run time; if obj has no
                                ' usable Count, the error is logged and no note row is added.
                                List.Add(New KeyValuePair("Note", New [String]("Elements " & i & " to " & obj.Count & " not shown."), ""))
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same ten-row limit and note as the enumerable constructor, but names are just the bracketed
    ''' index. IndexOf returns the first equal element, counting pairs too, so in the list {a
    ''' KeyValuePair, 7, 7} both integers are named [1].
    ''' </summary>
    Friend Sub New(ByVal _list As IList)
        Dim i As Integer = 0

        If Not _list Is Nothing Then
            For Each itm As Object In _list
                Dim obItm As KeyValuePair = TryCast(itm, KeyValuePair)
                If Not obItm Is Nothing Then
                    AddKeyValuePair(obItm)
                Else
                    i += 1
                    If i < 11 Then
                        If (useRealType(itm)) Then
                            List.Add(New KeyValuePair("[" & _list.IndexOf(itm).ToString & "]", itm, ""))
                        Else
                            List.Add(New KeyValuePair("[" & _list.IndexOf(itm).ToString & "]", New MyTypeDescriptor(New PSObjectContainer([PSObject].AsPSObject(itm))), ""))
                        End If
                    Else
                        If i = 11 Then
                            Try
                                List.Add(New KeyValuePair("Note", New [String]("Elements " & i & " to " & _list.Count & " not shown."), ""))
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Friend Function ItemCount() As Integer
        Return List.Count
    End Function

    ''' <summary>
    ''' Linear scan that returns the first matching pair; an empty name returns Nothing without
    ''' scanning.
    ''' </summary>
    Friend Function FindKeyValuePair(ByVal name As String) As KeyValuePair
        Dim k As KeyValuePair = Nothing
        If Not name = "" Then
            For Each Item As KeyValuePair In List
                If (Item.Name = name) Then
                    k = Item
                    Exit For
                End If
            Next
        End If

        Return k
    End Function

    ''' <summary>
    ''' Only the first matching row is removed; failures are written to CLog instead of being raised
    ''' to the caller.
    ''' </summary>
    Friend Sub RemoveKeyValuePair(ByVal name As String)
        Dim kvp As KeyValuePair
        Try
            If name IsNot "" Then
                For i As Integer = 0 To List.Count - 1

                    kvp = CType(List(i), KeyValuePair)
                    If (kvp.Name = name) Then
                        ' Exit For right after the removal matters: the loop bound was fixed at
                        ' the start, so continuing would index past the shortened list.
                        List.RemoveAt(i)
                        Exit For
                    End If
                Next

            End If
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Always stores a new pair with the same name, category and description. The value is chosen
    ''' in this order: a MyTypeDescriptor is kept, a PSObjectContainer is wrapped in one, Nothing
    ''' becomes the text (Nothing), simple types from useRealType are kept, and anything else is
    ''' wrapped via PSObject.AsPSObject, this time also passing the name and False.
    ''' </summary>
    Friend Sub AddKeyValuePair(ByVal ObjectItem As KeyValuePair)
        If (TypeOf ObjectItem.Value Is MyTypeDescriptor) Then
            List.Add(New KeyValuePair(ObjectItem.Name, ObjectItem.Value, ObjectItem.Category, ObjectItem.Description))
        Else
            If (TypeOf ObjectItem.Value Is PSObjectContainer) Then
                List.Add(New KeyValuePair(ObjectItem.Name, New MyTypeDescriptor(CType(ObjectItem.Value, PSObjectContainer)), ObjectItem.Category, ObjectItem.Description))
            Else
                If ObjectItem.Value Is Nothing Then
                    List.Add(New KeyValuePair(ObjectItem.Name, "(Nothing)", ObjectItem.Category, ObjectItem.Description))
                Else
                    If (useRealType(ObjectItem.Value)) Then
                        List.Add(New KeyValuePair(ObjectItem.Name, ObjectItem.Value, ObjectItem.Category, ObjectItem.Description))
                    Else
                        List.Add(New KeyValuePair(ObjectItem.Name, New MyTypeDescriptor(New PSObjectContainer([PSObject].AsPSObject(ObjectItem.Value)), ObjectItem.Name, False), ObjectItem.Category, ObjectItem.Description))
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnClear()
        GetProperties()
    End Sub


    ''' <summary>
    ''' Zero-based; an index outside the list is swallowed and returns Nothing instead of throwing.
    ''' </summary>
    Default ReadOnly Property Item(ByVal index As Integer) As KeyValuePair
        Get
            Dim pair As KeyValuePair = Nothing
            Try
                pair = CType(List(index), KeyValuePair)
            Catch ex As Exception

            End Try

            Return pair
        End Get
    End Property

    ''' <summary>
    ''' These delegating members pass True for noCustomTypeDesc, so TypeDescriptor describes
    ''' MoreInfo by reflection instead of calling back into this implementation and recursing.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Overloads Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Overloads Function GetEvents(ByVal attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' The attribute filter is ignored, so the grid gets every row whatever attributes it asks for.
    ''' </summary>
    Public Overloads Function GetProperties(ByVal attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties()              'call non-interface GetProperties
    End Function

    ''' <summary>
    ''' Every descriptor is owned by this collection, so the grid hands MoreInfo back as the
    ''' component when it reads or writes a row.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Builds a new descriptor collection on every call, with one MyPropertyDescriptor for each
    ''' list index in order; an empty list gives an empty grid.
    ''' </summary>
    Public Overloads Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim props As New PropertyDescriptorCollection(Nothing)  'create a new collection object PDC
        Dim linkedItem As MyPropertyDescriptor
        For i As Integer = 0 To List.Count - 1
            linkedItem = New MyPropertyDescriptor(Me, i)               'create a new property descriptor for the item
            props.Add(linkedItem) 'add each item to the PDC
        Next

        Return props                        'return the PDC to be bound to the property grid
    End Function
End Class
