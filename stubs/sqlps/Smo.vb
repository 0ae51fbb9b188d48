' Part of the stand-in for SQL Server's sqlps module: the objects its SqlServer provider serves, named
' as SQL Server's management objects (SMO) are, with the properties the program reads or binds tasks
' to. Each answers from a PostgreSQL server through Npgsql: a server is an instance (DEFAULT is the
' default port, a number another port), its databases are the server's databases, and a database's
' tables are its tables outside the system schemas.
Imports System.Management.Automation
Imports System.Net
Imports System.Net.NetworkInformation
Imports Npgsql

Namespace Microsoft.SqlServer.Management.Smo

    Public Class Server
        ''' <summary>Where Debian's PostgreSQL listens on this machine for its own accounts (peer authentication).</summary>
        Private Const SocketFolder As String = "/var/run/postgresql"

        Private ReadOnly _host As String
        Private ReadOnly _instance As String
        Private ReadOnly _credential As PSCredential
        Private _version As String

        Friend Sub New(ByVal host As String, ByVal instance As String, ByVal credential As PSCredential)
            _host = host
            _instance = instance
            _credential = credential
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _host & "\" & _instance
            End Get
        End Property

        Public ReadOnly Property NetName() As String
            Get
                Return _host
            End Get
        End Property

        Public ReadOnly Property InstanceName() As String
            Get
                Return _instance
            End Get
        End Property

        Public ReadOnly Property VersionString() As String
            Get
                Return _version
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "[" & Name & "]"
        End Function

        ''' <summary>Connects once, so that a server that does not answer is reported as SQL Server's provider does.</summary>
        Friend Sub Connect()
            Try
                Using c As NpgsqlConnection = Open("postgres")
                    _version = c.ServerVersion
                End Using
            Catch ex As Exception
                Throw New InvalidOperationException("Could not connect to '" & Name & "'. [Failed to connect to server " & _host & ". " & ex.Message & "]", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Without a credential (Windows authentication) the account of this machine's user signs in:
        ''' on this machine through the server's socket, elsewhere by name; with one, its user and password.
        ''' </summary>
        Friend Function Open(ByVal database As String) As NpgsqlConnection
            Dim b As New NpgsqlConnectionStringBuilder()
            b.Database = database
            b.Timeout = 5
            If Not String.Equals(_instance, "DEFAULT", StringComparison.OrdinalIgnoreCase) Then
                Dim port As Integer
                If Not Integer.TryParse(_instance, port) Then Throw New InvalidOperationException("No instance '" & _instance & "' on " & _host & ".")
                b.Port = port
            End If
            If _credential Is Nothing OrElse String.IsNullOrEmpty(_credential.UserName) Then
                b.Username = Environment.UserName
                b.Host = If(IsThisMachine(_host), SocketFolder, _host)
            Else
                b.Host = _host
                b.Username = _credential.UserName
                b.Password = _credential.GetNetworkCredential().Password
            End If
            Dim c As New NpgsqlConnection(b.ConnectionString)
            c.Open()
            Return c
        End Function

        Private Shared Function IsThisMachine(ByVal host As String) As Boolean
            Dim mine As IEnumerable(Of IPAddress) = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) a.Address)
            Return Dns.GetHostAddresses(host).Any(Function(a) IPAddress.IsLoopback(a) OrElse mine.Contains(a))
        End Function

        Friend Function Databases() As List(Of Database)
            Dim list As New List(Of Database)
            Using c As NpgsqlConnection = Open("postgres")
                Using cmd As New NpgsqlCommand("SELECT d.datname, pg_get_userbyid(d.datdba) FROM pg_database d WHERE NOT d.datistemplate AND d.datallowconn ORDER BY 1", c)
                    Using r As NpgsqlDataReader = cmd.ExecuteReader()
                        While r.Read()
                            list.Add(New Database(Me, r.GetString(0), r.GetString(1)))
                        End While
                    End Using
                End Using
            End Using
            Return list
        End Function
    End Class

    Public Class Database
        Private ReadOnly _server As Server
        Private ReadOnly _name As String
        Private ReadOnly _owner As String

        Friend Sub New(ByVal server As Server, ByVal name As String, ByVal owner As String)
            _server = server
            _name = name
            _owner = owner
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Owner() As String
            Get
                Return _owner
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "[" & _name & "]"
        End Function

        Friend Function Tables() As List(Of Table)
            Dim list As New List(Of Table)
            Using c As NpgsqlConnection = _server.Open(_name)
                Using cmd As New NpgsqlCommand("SELECT schemaname, tablename FROM pg_tables WHERE schemaname NOT IN ('pg_catalog', 'information_schema') ORDER BY 1, 2", c)
                    Using r As NpgsqlDataReader = cmd.ExecuteReader()
                        While r.Read()
                            list.Add(New Table(Me, r.GetString(0), r.GetString(1)))
                        End While
                    End Using
                End Using
            End Using
            Return list
        End Function

        Friend Function Open() As NpgsqlConnection
            Return _server.Open(_name)
        End Function
    End Class

    Public Class Table
        Private ReadOnly _database As Database
        Private ReadOnly _schema As String
        Private ReadOnly _name As String

        Friend Sub New(ByVal database As Database, ByVal schema As String, ByVal name As String)
            _database = database
            _schema = schema
            _name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Schema() As String
            Get
                Return _schema
            End Get
        End Property

        ''' <summary>The rows the table holds now.</summary>
        Public ReadOnly Property RowCount() As Long
            Get
                Using c As NpgsqlConnection = _database.Open()
                    Using cmd As New NpgsqlCommand("SELECT count(*) FROM " & Quote(_schema) & "." & Quote(_name), c)
                        Return Convert.ToInt64(cmd.ExecuteScalar())
                    End Using
                End Using
            End Get
        End Property

        Private Shared Function Quote(ByVal identifier As String) As String
            Return """" & identifier.Replace("""", """""") & """"
        End Function

        ''' <summary>Its name in the tree, as SQL Server's provider gives it: schema.name.</summary>
        Friend ReadOnly Property ChildName() As String
            Get
                Return _schema & "." & _name
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "[" & _schema & "].[" & _name & "]"
        End Function
    End Class
End Namespace
