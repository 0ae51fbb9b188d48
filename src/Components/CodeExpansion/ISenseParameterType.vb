' Tells whether an ISense parameter is given by position or by name.
Imports System.Management.Automation

Namespace Components.CodeExpansion
<DoNotObfuscate()> _
Enum ISenseParameterType
    positional
    named
End Enum

End Namespace
