' Property grid that can show its selected object as read-only by flipping, through reflection,
' the private flag inside each property's ReadOnlyAttribute. The flag is reapplied when ReadOnly
' is set and whenever the selected objects change, so a new object follows the current setting.
Imports System.ComponentModel
Imports System.Reflection
Class ReadOnlyPropertyGrid
    Inherits PropertyGrid
    Private isReadOnly As Boolean

    Public Overloads Property [ReadOnly]() As Boolean
        Get
            Return isReadOnly
        End Get
        Set(ByVal value As Boolean)
            isReadOnly = value
            ' Attributes are rewritten before Refresh so the redrawn rows show the new state.
            SetBrowsablePropertiesAsReadOnly(SelectedObject, value)
            Refresh()
        End Set
    End Property

    Protected Overrides Sub OnSelectedObjectsChanged(ByVal e As EventArgs)
        ' Runs before the base handler so the grid builds rows from attributes already set.
        SetBrowsablePropertiesAsReadOnly(SelectedObject, isReadOnly)
        MyBase.OnSelectedObjectsChanged(e)
    End Sub

    Private Sub SetBrowsablePropertiesAsReadOnly(ByVal selectedObject As Object, ByVal isReadOnly As Boolean)
        If selectedObject IsNot Nothing Then
            Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(selectedObject.[GetType]())

            For Each pd As PropertyDescriptor In properties
                ' Properties whose type implements ICollection are skipped and keep their own
                ' state.
                If pd.IsBrowsable AndAlso pd.PropertyType.GetInterface("ICollection", True) Is Nothing Then
                    Dim RoAttr As ReadOnlyAttribute = TryCast(pd.Attributes(GetType(ReadOnlyAttribute)), ReadOnlyAttribute)
                    ' Properties without their own ReadOnlyAttribute report the shared Default
                    ' instance; changing it would affect them all, so only declared attributes are
                    ' flipped.
                    If RoAttr IsNot Nothing AndAlso Not Object.ReferenceEquals(RoAttr, ReadOnlyAttribute.Default) Then
                        Dim isReadOnlyField As FieldInfo = RoAttr.[GetType]().GetField("isReadOnly", BindingFlags.NonPublic Or BindingFlags.Instance)
                        ' Mono keeps the flag in the backing field of IsReadOnly.
                        If isReadOnlyField Is Nothing Then isReadOnlyField = RoAttr.[GetType]().GetField("<IsReadOnly>k__BackingField", BindingFlags.NonPublic Or BindingFlags.Instance)
                        isReadOnlyField.SetValue(RoAttr, isReadOnly, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Nothing)
                    End If
                End If
            Next
        End If
    End Sub
End Class
