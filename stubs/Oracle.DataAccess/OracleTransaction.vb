' Stand-in for ODP.NET's OracleTransaction over an Npgsql transaction.
Namespace Oracle.DataAccess.Client
    ''' <summary>
    ''' Unlike ODP.NET's, not disposable here.
    ''' </summary>
    Public Class OracleTransaction
        Friend ReadOnly mtrnNpgsql As Npgsql.NpgsqlTransaction

        Friend Sub New(trn As Npgsql.NpgsqlTransaction)
            mtrnNpgsql = trn
        End Sub

        Public Sub Commit()
            mtrnNpgsql.Commit()
        End Sub

        Public Sub Rollback()
            mtrnNpgsql.Rollback()
        End Sub
    End Class
End Namespace
