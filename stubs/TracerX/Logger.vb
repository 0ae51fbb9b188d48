' Replacement for the TracerX logging library. The program imports the TracerX namespace and its
' Logger type (Imports TracerX.Logger) but calls no member of them, so the type is all there is.
Namespace TracerX

    Public Class Logger
    End Class

End Namespace
