' Part of the stand-in for SQL Server's sqlps module: its SqlServer provider, with the drive SQLSERVER:
' and drives mapped by New-PSDrive -PSProvider SqlServer -Root SQLSERVER:\SQL\<host>\<instance>
' [-Credential]. It serves only the part of SQL Server's tree that the program's SQL Explorer walks
' (each path with what Get-ChildItem lists there; Get-Item on a Server path gives the Server):
'   SQLSERVER:\SQL                                  this machine's name
'   SQL\<host>                                      its DEFAULT instance (a Server)
'   SQL\<host>\<instance>                           the folder Databases
'   ...\Databases                                   the server's databases (Database)
'   ...\Databases\<database>                        the folder Tables
'   ...\Databases\<database>\Tables                 its tables, named schema.name (Table)
' Folders are listed as their names (strings), as SQL Server's provider lists them. Every item is a
' container, as there (a table holds columns and more), though nothing is served below a table.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Provider
Imports System.Net
Imports Microsoft.SqlServer.Management.Smo

Namespace PspSqlps

    <CmdletProvider("SqlServer", ProviderCapabilities.Credentials)>
    Public Class SqlServerProvider
        Inherits NavigationCmdletProvider

        Private Const Drive As String = "SQLSERVER:"

        ' The root ends in the separator pwsh writes the roots of mapped drives with (here "/"): a mapped
        ' drive's root must start with it, or pwsh keeps a location there as typed, and ".." and "."
        ' from it name nothing.
        Protected Overrides Function InitializeDefaultDrives() As Collection(Of PSDriveInfo)
            Return New Collection(Of PSDriveInfo) From {New PSDriveInfo("SQLSERVER", ProviderInfo, Drive & IO.Path.DirectorySeparatorChar, "SQL Server", Nothing)}
        End Function

        Protected Overrides Function NewDrive(ByVal drive As PSDriveInfo) As PSDriveInfo
            If Not drive.Root.StartsWith(SqlServerProvider.Drive, StringComparison.OrdinalIgnoreCase) Then
                Throw New ArgumentException("The root of a SqlServer drive is a path under SQLSERVER:\, such as SQLSERVER:\SQL\<host>\<instance>.")
            End If
            Return drive
        End Function

        ''' <summary>The names below the drive, without it: SQLSERVER:\SQL\h\i\Databases gives SQL, h, i, Databases.</summary>
        Private Shared Function Parts(ByVal path As String) As String()
            If path.StartsWith(Drive, StringComparison.OrdinalIgnoreCase) Then path = path.Substring(Drive.Length)
            Return path.Split(New Char() {"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        Private Shared Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The server the names start with, connected with the credential given to the command or else to its drive.</summary>
        Private Function ServerAt(ByVal p As String()) As Server
            Dim given As PSCredential = Credential
            If (given Is Nothing OrElse String.IsNullOrEmpty(given.UserName)) AndAlso PSDriveInfo IsNot Nothing Then given = PSDriveInfo.Credential
            Dim s As New Server(p(1), p(2), given)
            s.Connect()
            Return s
        End Function

        ''' <summary>The items one level below the names, each with its name, or Nothing where no container is.</summary>
        Private Function ChildrenOf(ByVal p As String()) As List(Of KeyValuePair(Of String, Object))
            Dim list As New List(Of KeyValuePair(Of String, Object))
            Dim add As Action(Of String, Object) = Sub(n, o) list.Add(New KeyValuePair(Of String, Object)(n, o))
            If p.Length = 0 Then
                add("SQL", "SQL")
            ElseIf Not Same(p(0), "SQL") Then
                Return Nothing
            ElseIf p.Length = 1 Then
                add(Dns.GetHostName(), Dns.GetHostName())
            ElseIf p.Length = 2 Then
                add("DEFAULT", New Server(p(1), "DEFAULT", Nothing))
            ElseIf p.Length = 3 Then
                add("Databases", "Databases")
            ElseIf p.Length = 4 AndAlso Same(p(3), "Databases") Then
                For Each d As Database In ServerAt(p).Databases()
                    add(d.Name, d)
                Next
            ElseIf p.Length = 5 AndAlso Same(p(3), "Databases") Then
                If DatabaseAt(p) Is Nothing Then Return Nothing
                add("Tables", "Tables")
            ElseIf p.Length = 6 AndAlso Same(p(3), "Databases") AndAlso Same(p(5), "Tables") Then
                Dim d As Database = DatabaseAt(p)
                If d Is Nothing Then Return Nothing
                For Each t As Table In d.Tables()
                    add(t.ChildName, t)
                Next
            Else
                Return Nothing
            End If
            Return list
        End Function

        Private Function DatabaseAt(ByVal p As String()) As Database
            Return ServerAt(p).Databases().FirstOrDefault(Function(d) d.Name = p(4))
        End Function

        ''' <summary>The item the path names, or Nothing; a server that does not answer is an error.</summary>
        Private Function ItemAt(ByVal path As String) As Object
            Dim p As String() = Parts(path)
            If p.Length = 0 Then Return Drive & "\"
            If p.Length = 3 AndAlso Same(p(0), "SQL") Then Return ServerAt(p)
            Dim siblings As List(Of KeyValuePair(Of String, Object)) = ChildrenOf(p.Take(p.Length - 1).ToArray())
            If siblings Is Nothing Then Return Nothing
            Return siblings.Where(Function(kv) kv.Key = p(p.Length - 1)).Select(Function(kv) kv.Value).FirstOrDefault()
        End Function


        Protected Overrides Function IsValidPath(ByVal path As String) As Boolean
            Return True
        End Function

        ''' <summary>A server's path names it whether it answers or not: reading it tells.</summary>
        Protected Overrides Function ItemExists(ByVal path As String) As Boolean
            Dim p As String() = Parts(path)
            If p.Length = 3 AndAlso Same(p(0), "SQL") Then Return True
            Return ItemAt(path) IsNot Nothing
        End Function

        Protected Overrides Function IsItemContainer(ByVal path As String) As Boolean
            Return ItemExists(path)
        End Function

        Protected Overrides Function HasChildItems(ByVal path As String) As Boolean
            Dim children As List(Of KeyValuePair(Of String, Object)) = ChildrenOf(Parts(path))
            Return children IsNot Nothing AndAlso children.Count > 0
        End Function

        Protected Overrides Sub GetItem(ByVal path As String)
            Dim item As Object
            Try
                item = ItemAt(path)
            Catch ex As Exception
                WriteError(New ErrorRecord(ex, "ConnectionFailure", ErrorCategory.ConnectionError, path))
                Return
            End Try
            If item IsNot Nothing Then WriteItemObject(item, path, True)
        End Sub

        Protected Overrides Sub GetChildItems(ByVal path As String, ByVal recurse As Boolean)
            Dim children As List(Of KeyValuePair(Of String, Object))
            Try
                children = ChildrenOf(Parts(path))
            Catch ex As Exception
                WriteError(New ErrorRecord(ex, "ConnectionFailure", ErrorCategory.ConnectionError, path))
                Return
            End Try
            If children Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, Object) In children
                Dim childPath As String = MakePath(path, kv.Key)
                WriteItemObject(kv.Value, childPath, True)
                If recurse Then GetChildItems(childPath, True)
            Next
        End Sub

        Protected Overrides Sub GetChildNames(ByVal path As String, ByVal returnContainers As ReturnContainers)
            Dim children As List(Of KeyValuePair(Of String, Object)) = ChildrenOf(Parts(path))
            If children Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, Object) In children
                WriteItemObject(kv.Key, MakePath(path, kv.Key), True)
            Next
        End Sub
    End Class
End Namespace
