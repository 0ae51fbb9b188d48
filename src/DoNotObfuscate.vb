''' <summary>
''' Empty attribute type visible only inside this assembly, serving purely as a marker.
''' </summary>
Friend Class DoNotObfuscate
    Inherits System.Attribute

End Class
