' Hides the BufferSize property from design-time property lists by removing it after the base
' class has filtered them.
#If Not VIEWING Then
Namespace ST.Components
    Friend Class MyControlDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PostFilterProperties(properties)
            properties.Remove("BufferSize")
        End Sub
    End Class
End Namespace
#End If
