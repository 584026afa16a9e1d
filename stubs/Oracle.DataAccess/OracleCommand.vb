' Stand-in for ODP.NET's OracleCommand and its parameter collection. Npgsql takes the :NAME
' placeholders of the Oracle SQL as they are.
Namespace Oracle.DataAccess.Client
    Public Class OracleCommand
        Implements IDisposable

        Private ReadOnly mcmdNpgsql As New Npgsql.NpgsqlCommand()
        Private mcnnOracle As OracleConnection
        Private ReadOnly mParameters As New OracleParameterCollection(mcmdNpgsql.Parameters)

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OracleConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
            Get
                Return mcmdNpgsql.CommandText
            End Get
            Set(value As String)
                mcmdNpgsql.CommandText = value
            End Set
        End Property

        Public Property CommandType As CommandType
            Get
                Return mcmdNpgsql.CommandType
            End Get
            Set(value As CommandType)
                mcmdNpgsql.CommandType = value
            End Set
        End Property

        Public Property Connection As OracleConnection
            Get
                Return mcnnOracle
            End Get
            Set(value As OracleConnection)
                mcnnOracle = value
                mcmdNpgsql.Connection = If(value Is Nothing, Nothing, value.mcnnNpgsql)
            End Set
        End Property

        ' A PostgreSQL session runs every statement inside its open transaction, so the
        ' transaction is only kept, as ODP.NET keeps it, and not handed on.
        Public Property Transaction As OracleTransaction

        Public ReadOnly Property Parameters As OracleParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(mcmdNpgsql.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return mcmdNpgsql.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mcmdNpgsql.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcmdNpgsql.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Private ReadOnly mParameters As Npgsql.NpgsqlParameterCollection

        Friend Sub New(parameters As Npgsql.NpgsqlParameterCollection)
            mParameters = parameters
        End Sub

        ''' <summary>
        ''' Npgsql matches each value to the placeholder of the same name, whereas ODP.NET binds by
        ''' position unless BindByName is set. This Add also returns nothing, while ODP.NET's
        ''' returns the new parameter.
        ''' </summary>
        Public Sub Add(name As String, value As Object)
            mParameters.AddWithValue(name, If(value, DBNull.Value))
        End Sub

        Public Sub Clear()
            mParameters.Clear()
        End Sub
    End Class
End Namespace
