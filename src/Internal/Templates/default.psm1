<#
.SYNOPSIS
    Short description of the module.
#>

function Get-Example {
    [CmdletBinding()]
    param()
    "Example"
}

Export-ModuleMember -Function Get-Example
