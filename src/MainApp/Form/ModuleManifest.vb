' Holds the editable settings of a PowerShell module manifest as an object shown in a property
' grid, where Category and Description attributes group and explain each entry. Each property
' wraps a private field whose initializer supplies its starting value. A few setters adjust their
' input: the module version can't stay all zeros, the processor architecture is folded to one of
' four spellings, and the four export lists fall back to "*". Version numbers are held in Version4
' and Version2, small mutable classes built by parsing a dotted string, which the manifest creates
' for its version defaults. List settings stay plain strings and are never split here.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Namespace MainApp.Form
''' <summary>
''' Grid metadata for the class; its properties are grouped below under the General, Hosting, Module
''' Dependencies, Module Exports and Module Packaging categories.
''' </summary>
<Description("Manifest Properties")> _
<DefaultProperty("Title")> _
Public Class ManifestProperties

#Region "Constructor"
    ''' <summary>
    ''' Does no work, because each field takes its starting value from its own initializer, so a new
    ''' instance already holds a fresh GUID, the current user name and the version defaults.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Fields"

    Private _ModuleToProcess As String

    Private _ModuleVersion As New Version4("1.0.0.0")
    <DefaultValue("")> _
    <Category("General")> _
    <Description("Module version.")> _
    Public Property ModuleVersion() As Version4
        Get
            ' Returns the stored object itself, so changing Major or another part on the returned
            ' value changes this manifest's version without passing through the setter's zero
            ' check.
            Return _ModuleVersion
        End Get
        Set(ByVal value As Version4)
            'Make sure the developer can not set the version to 0.0.0.0.
            If value.Major = 0 And value.Minor = 0 And value.Build = 0 And value.Private = 0 Then
                value.Major = 1
                _ModuleVersion = value
            Else
                _ModuleVersion = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Each new instance gets its own GUID, stored as a string in the standard hyphenated form that
    ''' Guid.ToString produces.
    ''' </summary>
    Private _GUID As String = System.Guid.NewGuid.ToString
    ''' <summary>
    ''' [ReadOnly](True) makes the grid show this value without letting the user edit it. Code can
    ''' still assign any string through the public setter, and nothing checks that string's format.
    ''' </summary>
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("General")> _
    <Description("ID used to uniquely identify this module.")> _
    <[ReadOnly](True)> _
    Public Property GUID() As String
        Get
            Return _GUID
        End Get
        Set(ByVal value As String)
            _GUID = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as the Windows logon name of the account running the program, taken once when the
    ''' instance is created.
    ''' </summary>
    Private _Author As String = System.Environment.UserName
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("General")> _
    <Description("Author of this module.")> _
    <[ReadOnly](False)> _
    Public Property Author() As String
        Get
            Return _Author
        End Get
        Set(ByVal value As String)
            _Author = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as placeholder text in angle brackets, which is stored and returned as is until
    ''' someone replaces it.
    ''' </summary>
    Private _CompanyName As String = "<company name>"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("General")> _
    <Description("Company or vendor of this module.")> _
    <[ReadOnly](False)> _
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Private _Copyright As String = "(c) 2014. All rights reserved."
    <DefaultValue("(c) <year> <username>. All rights reserved")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("General")> _
    <Description("Copyright statement for this module.")> _
    <[ReadOnly](False)> _
    Public Property Copyright() As String
        Get
            Return _Copyright
        End Get
        Set(ByVal value As String)
            _Copyright = value
        End Set
    End Property

    ''' <summary>
    ''' Like CompanyName, starts as placeholder text that the setter never replaces or validates.
    ''' </summary>
    Private _Description As String = "<module description>"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("General")> _
    <Description("Description of the functionality provided by this module.")> _
    <[ReadOnly](False)> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' Version2 parses "2.0" into Major 2 and Minor 0. The PowerShell engine, host and .NET
    ''' Framework minimums below all start from this same string, each with its own object.
    ''' </summary>
    Private _PowerShellVersion As New Version2("2.0")
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Minimum version of the Windows PowerShell engine required by this module.")>
    <[ReadOnly](False)> _
    Public Property PowerShellVersion() As Version2
        Get
            Return _PowerShellVersion
        End Get
        Set(ByVal value As Version2)
            _PowerShellVersion = value
        End Set
    End Property

    ''' <summary>
    ''' An empty string is a valid stored value here; the setter takes any text, including Nothing,
    ''' without change.
    ''' </summary>
    Private _PowerShellHostName As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Name of the Windows PowerShell host required by this module. Leave blank if unknown.")>
    <[ReadOnly](False)> _
    Public Property PowerShellHostName() As String
        Get
            Return _PowerShellHostName
        End Get
        Set(ByVal value As String)
            _PowerShellHostName = value
        End Set
    End Property

    Private _PowerShellHostVersion As New Version2("2.0")
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Minimum version of the Windows PowerShell host required by this module.")>
    <[ReadOnly](False)> _
    Public Property PowerShellHostVersion() As Version2
        Get
            Return _PowerShellHostVersion
        End Get
        Set(ByVal value As Version2)
            _PowerShellHostVersion = value
        End Set
    End Property

    Private _DotNetFrameworkVersion As New Version2("2.0")
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Minimum version of the .NET Framework required by this module.")>
    <[ReadOnly](False)> _
    Public Property DotNetFrameworkVersion() As Version2
        Get
            Return _DotNetFrameworkVersion
        End Get
        Set(ByVal value As Version2)
            _DotNetFrameworkVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Parsed by Version4 as Major 2, Minor 0, Build 50727 and Private 0, since only three parts
    ''' are given and the fourth keeps its zero initializer.
    ''' </summary>
    Private _CLRVersion As New Version4("2.0.50727")
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Minimum version of the common language runtime (CLR) required by this module.")>
    <[ReadOnly](False)> _
    Public Property CLRVersion() As Version4
        Get
            Return _CLRVersion
        End Get
        Set(ByVal value As Version4)
            _CLRVersion = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps this at one of the canonical spellings.
    ''' </summary>
    Private _ProcessorArchitecture As String = "None"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Hosting")> _
    <Description("Processor architecture (None, X86, Amd64, IA64) required by this module.")>
    <[ReadOnly](False)> _
    Public Property ProcessorArchitecture() As String
        Get
            Return _ProcessorArchitecture
        End Get
        Set(ByVal value As String)
            ' Matching goes through ToLower, so any casing of the four names maps to its canonical
            ' form; for example "AMD64" or "amd64" becomes "Amd64". A Nothing value throws here
            ' before any check is reached.
            If value.ToLower = "x86" Then
                value = "X86"
            ElseIf value.ToLower = "none" Then
                value = "None"
            ElseIf value.ToLower = "amd64" Then
                value = "Amd64"
            ElseIf value.ToLower = "ia64" Then
                value = "IA64"
            End If

            ' This check is a case-sensitive whole-string test. Only one of the four canonical
            ' names is kept. A value with extra characters, such as " x86", fails.
            If value = "None" Or _
                value = "X86" Or _
                value = "Amd64" Or _
                value = "IA64" Then
                ' Reached only by a value that now equals one of the four canonical spellings, so
                ' the field never holds any other text.
                _ProcessorArchitecture = value
            Else
                ' Any other value, such as "arm" or "", makes the setter itself show an error
                ' dialog through MessageBoxEx and fall back to "None". Assigning from code, not
                ' only from the grid, can therefore pop up this box.
                MessageBoxEx.Show("Invalid ProcessorArchitecture value.", "Manifest Property Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _ProcessorArchitecture = "None"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as one free-form string, comma-separated as in the example text. The setter stores it
    ''' unchanged and does no splitting, trimming or existence checks on the names.
    ''' </summary>
    Private _RequiredModules As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Specifies modules that must be in the global session state. If the required modules are not in the global session state, attempts to import this module will fail.

Enter each module name as a string.

Example: FileTransfer,BackgroundModule")>
    <[ReadOnly](False)> _
    Public Property RequiredModules() As String
        Get
            Return _RequiredModules
        End Get
        Set(ByVal value As String)
            _RequiredModules = value
        End Set
    End Property

    ''' <summary>
    ''' Same handling as RequiredModules: the whole comma-separated list is one string stored as
    ''' entered.
    ''' </summary>
    Private _RequiredAssemblies As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Specifies the assembly (.dll) files that the module requires. Windows PowerShell loads the specified assemblies before updating types or formats, importing nested modules, or importing the module file that is specified in the value of the ModuleToProcess key.

Use this parameter to list all the assemblies that the module requires, including assemblies that must be loaded to update any formatting or type files that are listed in the FormatsToProcess or TypesToProcess keys, even if those assemblies are also listed as binary modules in the NestedModules key.

Example: assembly1.dll,assembly3.dll")>
    <[ReadOnly](False)> _
    Public Property RequiredAssemblies() As String
        Get
            Return _RequiredAssemblies
        End Get
        Set(ByVal value As String)
            _RequiredAssemblies = value
        End Set
    End Property

    Private _ScriptsToProcess As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Specifies script (.ps1) files that run in the caller's session state when the module is imported. You can use these scripts to prepare an environment, just as you might use a login script.

To specify scripts that run in the module's session state, use the NestedModules key.

Example: script1.ps1,script2.ps1")>
    <[ReadOnly](False)> _
    Public Property ScriptsToProcess() As String
        Get
            Return _ScriptsToProcess
        End Get
        Set(ByVal value As String)
            _ScriptsToProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as entered. Spaces after commas, as in the example, stay part of the string because
    ''' nothing here splits or trims it.
    ''' </summary>
    Private _TypesToProcess As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Specifies the type files (.ps1xml) that run when the module is imported.

When you import the module, Windows PowerShell runs the Update-TypeData cmdlet with the specified files. Because type files are not scoped, they affect all session states in the session.

Example: type1.ps1xml, type2.ps1xml")>
    <[ReadOnly](False)> _
    Public Property TypesToProcess() As String
        Get
            Return _TypesToProcess
        End Get
        Set(ByVal value As String)
            _TypesToProcess = value
        End Set
    End Property

    Private _FormatsToProcess As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Format files (.ps1xml) to be loaded when importing this module

When you import a module, Windows PowerShell runs the Update-FormatData cmdlet with the specified files. Because formatting files are not scoped, they affect all session states in the session.

Example: Format1.ps1xml, Format2.ps1xml")>
    <[ReadOnly](False)> _
    Public Property FormatsToProcess() As String
        Get
            Return _FormatsToProcess
        End Get
        Set(ByVal value As String)
            _FormatsToProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Order matters to PowerShell for this key, and since the value is kept as one string, the
    ''' order typed is the order stored.
    ''' </summary>
    Private _NestedModules As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Dependencies")> _
    <Description("Specifies script modules (.psm1) and binary modules (.dll) that are imported into the module's session state. The files in the NestedModules key run in the order in which they are listed in the value.

Example: mymodule1, mymodule2")>
    <[ReadOnly](False)> _
    Public Property NestedModules() As String
        Get
            Return _NestedModules
        End Get
        Set(ByVal value As String)
            _NestedModules = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as "*", the wildcard that exports every function, so a new manifest restricts
    ''' nothing.
    ''' </summary>
    Private _FunctionsToExport As String = "*"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Exports")> _
    <Description("Specifies the functions that the module exports. Wildcards are permitted.

You can use this parameter to restrict the functions that are exported by the module. It can remove functions from the list of exported aliases, but it cannot add functions to the list.

Example: myfunction, foo*")>
    <[ReadOnly](False)> _
    Public Property FunctionsToExport() As String
        Get
            Return _FunctionsToExport
        End Get
        Set(ByVal value As String)
            ' An empty entry is turned back into "*", so clearing the field in the grid restores
            ' export-all rather than exporting nothing. VB's = treats Nothing as equal to "", so
            ' Nothing also becomes "*". A value of only spaces is not equal to "" and is kept as
            ' is.
            If value = "" Then
                value = "*"
            End If
            _FunctionsToExport = value
        End Set
    End Property

    Private _CmdletsToExport As String = "*"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Exports")> _
    <Description("Specifies the cmdlets that the module exports. Wildcards are permitted.

You can use this parameter to restrict the cmdlets that are exported by the module. It can remove cmdlets from the list of exported cmdlets, but it cannot add cmdlets to the list.

Example: mycmdlet, myothercmdlets*")>
    <[ReadOnly](False)> _
    Public Property CmdletsToExport() As String
        Get
            Return _CmdletsToExport
        End Get
        Set(ByVal value As String)
            ' Same fallback as FunctionsToExport, where both "" and Nothing are stored as "*".
            If value = "" Then
                value = "*"
            End If
            _CmdletsToExport = value
        End Set
    End Property

    Private _VariablesToExport As String = "*"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Exports")> _
    <Description("Specifies the variables that the module exports. Wildcards are permitted.

You can use this parameter to restrict the variables that are exported by the module. It can remove variables from the list of exported variables, but it cannot add variables to the list.

Example: myvar, myothervars*")>
    <[ReadOnly](False)> _
    Public Property VariablesToExport() As String
        Get
            Return _VariablesToExport
        End Get
        Set(ByVal value As String)
            ' Same fallback as FunctionsToExport, so the variables list can't be left empty.
            If value = "" Then
                value = "*"
            End If
            _VariablesToExport = value
        End Set
    End Property

    Private _AliasesToExport As String = "*"
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Exports")> _
    <Description("Specifies the aliases that the module exports. Wildcards are permitted.

You can use this parameter to restrict the aliases that are exported by the module. It can remove aliases from the list of exported aliases, but it cannot add aliases to the list.

Example: alias1, otheraliases*")>
    <[ReadOnly](False)> _
    Public Property AliasesToExport() As String
        Get
            Return _AliasesToExport
        End Get
        Set(ByVal value As String)
            ' Same fallback as FunctionsToExport, so the aliases list can't be left empty.
            If value = "" Then
                value = "*"
            End If
            _AliasesToExport = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a single string like the dependency lists, with no splitting or checking of the
    ''' module names.
    ''' </summary>
    Private _ModuleList As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Packaging")> _
    <Description("Lists all modules that are packaged with this module.

Enter each module name as a string.

These modules are not automatically processed.

Example: module1, module2")>
    <[ReadOnly](False)> _
    Public Property ModuleList() As String
        Get
            Return _ModuleList
        End Get
        Set(ByVal value As String)
            _ModuleList = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as entered; nothing checks that the listed files exist.
    ''' </summary>
    Private _FileList As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Packaging")> _
    <Description("Specifies all items that are included in the module.

This key is designed to act as a module inventory. These files are not automatically exported with the module.

Example: file1, file2")>
    <[ReadOnly](False)> _
    Public Property FileList() As String
        Get
            Return _FileList
        End Get
        Set(ByVal value As String)
            _FileList = value
        End Set
    End Property

    ''' <summary>
    ''' Free text, stored exactly as entered with no parsing, quoting or escaping.
    ''' </summary>
    Private _PrivateData As String = ""
    <DefaultValue("")> _
    <Browsable(True)> _
    <DesignOnly(False)> _
    <Bindable(False)> _
    <Category("Module Packaging")> _
    <Description("Private data to pass to the module specified in ModuleToProcess")>
    <[ReadOnly](False)> _
    Public Property PrivateData() As String
        Get
            Return _PrivateData
        End Get
        Set(ByVal value As String)
            _PrivateData = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Links this type to Version4Converter, which the grid uses to show and edit the value. The four
''' parts are plain mutable Integers with no range checks.
''' </summary>
<TypeConverter(GetType(Version4Converter))> _
Public Class Version4
    ''' <summary>
    ''' Each part starts at zero, so parts missing from the parsed string stay 0.
    ''' </summary>
    Private _Major As Integer = 0
    Private _Minor As Integer = 0
    Private _Build As Integer = 0
    Private _Private As Integer = 0

    Public Sub New(ByVal version As String)
        Try
            ' Trim on Nothing throws inside the Try, so a Nothing argument also ends as the
            ' ArgumentException below.
            If version.Trim <> "" Then
                Dim numbers() As String
                Dim remaining As String = ""
                ' Splitting on "." keeps empty pieces, so "1..2" yields an empty middle part that
                ' Int32.Parse rejects.
                numbers = Split(version, ".")
                If Not IsNothing(numbers) Then
                    If numbers.Length > 0 Then
                        ' Int32.Parse accepts surrounding spaces and a leading sign, so " 3 "
                        ' gives 3 and "-1" gives -1. Text such as "1a", or a part beyond
                        ' Int32.MaxValue, fails instead.
                        _Major = Int32.Parse(numbers(0))
                    End If
                    If numbers.Length > 1 Then
                        _Minor = Int32.Parse(numbers(1))
                    End If
                    If numbers.Length > 2 Then
                        _Build = Int32.Parse(numbers(2))
                    End If
                    If numbers.Length > 3 Then
                        _Private = Int32.Parse(numbers(3))
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in parsing, whether format or overflow, becomes an ArgumentException
            ' whose message quotes the input, so no partly filled object reaches the caller.
            Throw New ArgumentException("Can not convert '" & version & "' to type ApplicationVersion")
        End Try
    End Sub

    <Description("Set the major part of version number")> _
    Public Property Major() As Integer
        Get
            Return _Major
        End Get
        Set(ByVal value As Integer)
            _Major = value
        End Set
    End Property

    <Description("Set the minor part of version number")> _
    Public Property Minor() As Integer
        Get
            Return _Minor
        End Get
        Set(ByVal value As Integer)
            _Minor = value
        End Set
    End Property

    <Description("Set the build part of version number")> _
    Public Property Build() As Integer
        Get
            Return _Build
        End Get
        Set(ByVal value As Integer)
            _Build = value
        End Set
    End Property

    <Description("Set the private part of version number")> _
    Public Property [Private]() As Integer
        Get
            Return _Private
        End Get
        Set(ByVal value As Integer)
            _Private = value
        End Set
    End Property

End Class

''' <summary>
''' Two-part counterpart of Version4, used for the PowerShell and .NET Framework minimums and edited
''' in the grid through Version2Converter.
''' </summary>
<TypeConverter(GetType(Version2Converter))> _
Public Class Version2
    Private _Major As Integer = 0
    Private _Minor As Integer = 0

    ''' <summary>
    ''' Same parsing as Version4, but only the first two parts are read. "4.5.1" gives Major 4 and
    ''' Minor 5, and a third part is ignored without being parsed, so even "4.5.x" succeeds.
    ''' </summary>
    Public Sub New(ByVal version As String)
        Try
            If version.Trim <> "" Then
                Dim numbers() As String
                Dim remaining As String = ""
                numbers = Split(version, ".")
                If Not IsNothing(numbers) Then
                    If numbers.Length > 0 Then
                        _Major = Int32.Parse(numbers(0))
                    End If
                    If numbers.Length > 1 Then
                        _Minor = Int32.Parse(numbers(1))
                    End If
                End If
            End If
        Catch ex As Exception
            ' A bad first or second part, or a Nothing input, surfaces as ArgumentException
            ' quoting the input string.
            Throw New ArgumentException("Can not convert '" & version & "' to type ApplicationVersion")
        End Try
    End Sub

    ''' <summary>
    ''' As in Version4, any Integer is accepted, including negative values.
    ''' </summary>
    <Description("Set the major part of version number")> _
    Public Property Major() As Integer
        Get
            Return _Major
        End Get
        Set(ByVal value As Integer)
            _Major = value
        End Set
    End Property

    <Description("Set the minor part of version number")> _
    Public Property Minor() As Integer
        Get
            Return _Minor
        End Get
        Set(ByVal value As Integer)
            _Minor = value
        End Set
    End Property

End Class

End Namespace
