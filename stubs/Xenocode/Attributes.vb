' Stand-in for Xenocode.Client.Attributes (obfuscator markers): the attributes do nothing.
Namespace Xenocode.Client.Attributes

    <AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=False)>
    Public Class DoNotObfuscate
        Inherits Attribute
    End Class

    Public Class AttributeList

        Public Class AttributeInfo
        End Class

    End Class

End Namespace
