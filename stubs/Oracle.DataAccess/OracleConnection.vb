' Stand-in for the Oracle data provider (Oracle.DataAccess.Client), which cannot be had here.
' It hands every call on to Npgsql and a local PostgreSQL. The connection value keeps Oracle's
' form ("User Id=…;Password=…;Data Source=host:port/database"); it is turned into Npgsql's here.
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Inherits DbConnection

        Friend ReadOnly mcnnNpgsql As New NpgsqlConnection()
        Private mstrConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mstrConnectionString
            End Get
            Set(ByVal value As String)
                mstrConnectionString = value
                ' Only User Id, Password and Data Source are carried over; any other key, such as
                ' pooling or timeout settings, is dropped here, where the Oracle provider would
                ' apply it.
                Dim oracle As New DbConnectionStringBuilder() With {.ConnectionString = value}
                Dim pg As New NpgsqlConnectionStringBuilder()
                If oracle.ContainsKey("User Id") Then pg.Username = CStr(oracle("User Id"))
                If oracle.ContainsKey("Password") Then pg.Password = CStr(oracle("Password"))
                If oracle.ContainsKey("Data Source") Then
                    ' host[:port]/database
                    Dim source As String = CStr(oracle("Data Source"))
                    Dim hostPort As String = source
                    If source.Contains("/") Then
                        hostPort = source.Substring(0, source.IndexOf("/"c))
                        pg.Database = source.Substring(source.IndexOf("/"c) + 1)
                    End If
                    If hostPort.Contains(":") Then
                        pg.Port = CInt(hostPort.Substring(hostPort.IndexOf(":"c) + 1))
                        hostPort = hostPort.Substring(0, hostPort.IndexOf(":"c))
                    End If
                    pg.Host = hostPort
                End If
                mcnnNpgsql.ConnectionString = pg.ConnectionString
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return mcnnNpgsql.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return mcnnNpgsql.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' Gives the PostgreSQL server's version, not an Oracle one.
                Return mcnnNpgsql.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return mcnnNpgsql.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            mcnnNpgsql.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Close()
            mcnnNpgsql.Close()
        End Sub

        Public Overrides Sub Open()
            mcnnNpgsql.Open()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return mcnnNpgsql.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OracleCommand() With {.Connection = Me}
        End Function

    End Class

End Namespace
