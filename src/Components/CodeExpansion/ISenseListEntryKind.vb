' Names the kinds of entry an ISense list can hold: commands and their parameters, COM, WMI and
' .NET items, and files or folders, each in plain, single-quoted and double-quoted form.
Namespace Components.CodeExpansion
<DoNotObfuscate()> _
Public Enum ISenseListEntryKind
    Cmdlet
    CmdletParameter
    [Function]
    Script
    Filter
    ExternalScript
    COMComponent
    Enumeration
    WMINamespace
    WMIClass
    Method
    [Property]
    ParameterizedProperty
    [Event]
    NETNamespaceStatic
    NETNamespace
    NETClassStatic
    NETClass
    NETEnum
    MethodParameter
    FolderPlain
    FolderSingleQuote
    FolderDoubleQuote
    FilePlain
    FileSingleQuote
    FileDoubleQuote
End Enum

End Namespace
