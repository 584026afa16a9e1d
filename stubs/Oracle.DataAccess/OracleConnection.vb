' Stand-in for ODP.NET's OracleConnection: the connection string is an Npgsql one and the
' server is the PostgreSQL that stubs/pg.sh starts.
Namespace Oracle.DataAccess.Client
    ''' <summary>
    ''' Not a DbConnection here, unlike ODP.NET's OracleConnection.
    ''' </summary>
    Public Class OracleConnection
        Implements IDisposable

        Friend ReadOnly mcnnNpgsql As New Npgsql.NpgsqlConnection()

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            mcnnNpgsql.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return mcnnNpgsql.ConnectionString
            End Get
            Set(value As String)
                mcnnNpgsql.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnnNpgsql.State
            End Get
        End Property

        Public Sub Open()
            mcnnNpgsql.Open()
        End Sub

        Public Sub Close()
            mcnnNpgsql.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnnNpgsql.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcnnNpgsql.Dispose()
        End Sub
    End Class
End Namespace
