' Stand-in for Oracle.DataAccess.Client (Oracle's data provider), which is not to be had.
' OracleConnection and OracleTransaction hand every call on to Npgsql; the connection string is a
' PostgreSQL one (the settings' Xmlオラクル), and the other stand-ins run their SQL through it.
Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Friend ReadOnly mcnnPg As New Npgsql.NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnnPg.ConnectionString
            End Get
            Set(value As String)
                mcnnPg.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnnPg.State
            End Get
        End Property

        Public Sub Open()
            mcnnPg.Open()
        End Sub

        Public Sub Close()
            mcnnPg.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnnPg.BeginTransaction())
        End Function

        ''' <summary>A command on this connection with the values bound as @p0, @p1, ... in order.</summary>
        Friend Function Command(strSQL As String, ParamArray values() As Object) As Npgsql.NpgsqlCommand
            Dim cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnPg)
            For intI As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & intI, values(intI))
            Next
            Return cmd
        End Function

        ''' <summary>The rows of a query, in a new DataTable.</summary>
        Friend Function Table(strSQL As String, ParamArray values() As Object) As DataTable
            Dim dtb As New DataTable
            Using rdr = Command(strSQL, values).ExecuteReader()
                dtb.Load(rdr)
            End Using
            Return dtb
        End Function
    End Class

    Public Class OracleTransaction
        Friend ReadOnly mtrnPg As Npgsql.NpgsqlTransaction

        Friend Sub New(trn As Npgsql.NpgsqlTransaction)
            mtrnPg = trn
        End Sub

        Public Sub Commit()
            mtrnPg.Commit()
        End Sub
    End Class

End Namespace
