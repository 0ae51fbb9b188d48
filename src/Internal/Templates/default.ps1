<#
.SYNOPSIS
    Short description of the script.
.DESCRIPTION
    Longer description of the script.
#>
param()

