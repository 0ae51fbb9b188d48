' Project-wide shared state: two Boolean flags that start as False, the dynamic syntax language
' object and an image index, all public so that any code can read or replace them.
Option Strict Off
Option Explicit On

Imports ActiproSoftware.Shared
Imports ActiproSoftware.SyntaxEditor

Imports Microsoft.VisualBasic
Imports System.ComponentModel.Design
Imports System.Management.Automation

Imports Microsoft.PowerShell.Commands
Imports PSP.Runspaces
Imports TracerX

Module Globals
	Public _showPSBase As Boolean = False
	Public _showSyncRoot As Boolean = False
    Public syntaxlanguage As Addons.Dynamic.DynamicSyntaxLanguage
    Public imageindex As Integer


End Module
